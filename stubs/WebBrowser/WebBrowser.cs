// Stand-in for the page engine of Mono's WinForms WebBrowser (Mono.WebKit.WebBrowser in mono-webkit, chosen by
// MONO_BROWSER_ENGINE=webkit): no rendering. One object answers as the engine, its navigation, its document and the
// document's root element: a navigation finishes at once (about:blank empties the page, a file is read),
// Document.Write adds to the page, and the root element's HTML is the page. The engine's interfaces are those of
// Mono.WebBrowser on this machine; the object is made at run time with a method for each of their members.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.CompilerServices;
using System.Runtime.Remoting.Proxies;
namespace Mono.WebKit
{
    /// <summary>What Mono's WebBrowser asks for by name; it is made as an instance of the engine type.</summary>
    [Engine]
    public class WebBrowser : ContextBoundObject { }

    [AttributeUsage(AttributeTargets.Class)]
    class EngineAttribute : ProxyAttribute
    {
        public override MarshalByRefObject CreateInstance(Type serverType) => (MarshalByRefObject)Activator.CreateInstance(Page.EngineType);
    }

    /// <summary>The page of one engine object, and the calls of its members.</summary>
    public class Page
    {
        static readonly ConditionalWeakTable<object, Page> Pages = new ConditionalWeakTable<object, Page>();
        string html = "";
        readonly Dictionary<string, Delegate> handlers = new Dictionary<string, Delegate>();

        public static object Call(object self, string name, object[] args, Type returns)
        {
            var page = Pages.GetOrCreateValue(self);
            if (name.StartsWith("add_")) page.handlers[name.Substring(4)] = Delegate.Combine(page.handlers.TryGetValue(name.Substring(4), out var d) ? d : null, (Delegate)args[0]);
            else if (name.StartsWith("remove_") && page.handlers.TryGetValue(name.Substring(7), out var h)) page.handlers[name.Substring(7)] = Delegate.Remove(h, (Delegate)args[0]);
            else if (name == "Go" && args[0] is string url)
            {
                var file = url.StartsWith("file:") ? new Uri(url).LocalPath : url;
                page.html = File.Exists(file) ? File.ReadAllText(file) : "";
                if (page.handlers.TryGetValue("LoadFinished", out var done))
                    done.DynamicInvoke(self, Activator.CreateInstance(done.GetType().GetMethod("Invoke").GetParameters()[1].ParameterType, url));
            }
            else if (name == "Write") page.html += args[0];
            else if (name == "Render" && args[0] is string text) page.html = text;
            else if (name == "set_OuterHTML" || name == "set_InnerHTML") page.html = (string)args[0];
            else if (name == "get_OuterHTML" || name == "get_InnerHTML") return page.html;
            else if (returns.IsInterface && returns.IsInstanceOfType(self)) return self;
            else if (returns == typeof(bool)) return name == "Load" || name == "get_Initialized";
            return returns.IsValueType && returns != typeof(void) ? Activator.CreateInstance(returns) : null;
        }

        /// <summary>A type implementing the engine, navigation, document and element interfaces, each member calling Call.</summary>
        internal static readonly Type EngineType = Make();
        static Type Make()
        {
            var api = Assembly.Load("Mono.WebBrowser, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756");
            var faces = new[] { "IWebBrowser", "DOM.INavigation", "DOM.IDocument", "DOM.IElement" }.Select(n => api.GetType("Mono.WebBrowser." + n))
                .SelectMany(i => new[] { i }.Concat(i.GetInterfaces())).Distinct().ToArray();
            var module = AppDomain.CurrentDomain.DefineDynamicAssembly(new AssemblyName("mono-webkit-page"), AssemblyBuilderAccess.Run).DefineDynamicModule("page");
            var type = module.DefineType("Mono.WebKit.Page.Engine", TypeAttributes.Public, typeof(MarshalByRefObject), faces);
            var call = typeof(Page).GetMethod(nameof(Call));
            foreach (var m in faces.SelectMany(i => i.GetMethods()))
            {
                var ps = m.GetParameters();
                var mb = type.DefineMethod(m.DeclaringType.FullName + "." + m.Name, MethodAttributes.Private | MethodAttributes.Virtual | MethodAttributes.Final | MethodAttributes.HideBySig | MethodAttributes.NewSlot,
                    m.ReturnType, ps.Select(p => p.ParameterType).ToArray());
                var il = mb.GetILGenerator();
                il.Emit(OpCodes.Ldarg_0); il.Emit(OpCodes.Ldstr, m.Name);
                il.Emit(OpCodes.Ldc_I4, ps.Length); il.Emit(OpCodes.Newarr, typeof(object));
                for (int i = 0; i < ps.Length; i++)
                {
                    var t = ps[i].ParameterType;
                    il.Emit(OpCodes.Dup); il.Emit(OpCodes.Ldc_I4, i); il.Emit(OpCodes.Ldarg, i + 1);
                    if (t.IsByRef) { il.Emit(OpCodes.Pop); il.Emit(OpCodes.Ldnull); } else if (t.IsValueType) il.Emit(OpCodes.Box, t);
                    il.Emit(OpCodes.Stelem_Ref);
                }
                il.Emit(OpCodes.Ldtoken, m.ReturnType); il.Emit(OpCodes.Call, typeof(Type).GetMethod(nameof(Type.GetTypeFromHandle)));
                il.Emit(OpCodes.Call, call);
                if (m.ReturnType == typeof(void)) il.Emit(OpCodes.Pop); else il.Emit(OpCodes.Unbox_Any, m.ReturnType);
                il.Emit(OpCodes.Ret);
                type.DefineMethodOverride(mb, m);
            }
            return type.CreateType();
        }
    }
}
