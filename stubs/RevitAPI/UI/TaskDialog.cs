// Stand-in for the host API's TaskDialog: prints its title and text and answers as the user closing it would.
using System;
namespace Autodesk.Revit.UI
{
    public class TaskDialog
    {
        public TaskDialog(string title) { Title = title; }
        public string Title { get; set; }
        public string MainInstruction { get; set; }
        public string MainContent { get; set; }
        public TaskDialogResult Show() { Console.WriteLine($"[{Title}] {MainInstruction} {MainContent}".TrimEnd()); return TaskDialogResult.Close; }
        public static TaskDialogResult Show(string title, string mainInstruction) => new TaskDialog(title) { MainInstruction = mainInstruction }.Show();
    }
}
