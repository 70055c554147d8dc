// The tests reach the started ribbon and its toolbox handler, as the toolbox page does.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Ribbon.Tests")]
