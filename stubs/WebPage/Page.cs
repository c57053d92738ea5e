// Stand-in for the web pages that the WebView2 and WebBrowser controls show. No browser engine runs
// here (the WebView2 runtime and Mono's browser engine are not to be had), so the page's part is done
// from outside, as the engine would report it: a navigation the page starts, the document a page has
// loaded, and the dialogs a user answers. Used by the examples and tests of the catalogue clients.
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;

namespace WebPage
{
    public static class Page
    {
        /// <summary>The page navigates to uri (a link or a script). Returns True when the host cancelled it.</summary>
        public static bool Navigate(WebView2 view, string uri)
        {
            var native = new NativeObject(typeof(CoreWebView2).Assembly.GetType("Microsoft.Web.WebView2.Core.Raw.ICoreWebView2NavigationStartingEventArgs"));
            native.Values["uri"] = uri;
            native.Values["cancel"] = 0;
            native.Values["isuserinitiated"] = 1;
            var args = (CoreWebView2NavigationStartingEventArgs)typeof(CoreWebView2NavigationStartingEventArgs)
                .GetConstructor(BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(object) }, null)
                .Invoke(new[] { native.GetTransparentProxy() });
            Raise(view, "CoreWebView2_NavigationStarting", args);
            return Convert.ToInt32(native.Values["cancel"]) != 0;
        }

        /// <summary>The page at uri has loaded and has the given title.</summary>
        public static void Navigated(WebBrowser browser, string uri, string title)
        {
            var native = new NativeObject(Type.GetType("Mono.WebBrowser.DOM.IDocument, Mono.WebBrowser"));
            native.Values["title"] = title;
            ConstructorInfo create = typeof(HtmlDocument).GetConstructors(BindingFlags.NonPublic | BindingFlags.Instance)
                .First(c => c.GetParameters().Length == 3);
            typeof(WebBrowser).GetField("document", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(browser, create.Invoke(new object[] { browser, null, native.GetTransparentProxy() }));
            Raise(browser, "OnNavigated", new WebBrowserNavigatedEventArgs(new Uri(uri)));
        }

        static readonly System.Collections.Generic.HashSet<Form> answered = new System.Collections.Generic.HashSet<Form>();

        /// <summary>
        /// Runs answer once on the next open form of the given type (name) that no earlier answer
        /// took, as a user would act on it. Disposing the result withdraws an answer that found no form.
        /// </summary>
        public static IDisposable WhenOpen(string formTypeName, Action<Form> answer)
        {
            EventHandler look = null;
            look = (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == formTypeName && f.Visible && !answered.Contains(f));
                if (form == null) return;
                Application.Idle -= look;
                answered.Add(form);
                answer(form);
            };
            Application.Idle += look;
            return new Withdraw(() => Application.Idle -= look);
        }

        sealed class Withdraw : IDisposable
        {
            readonly Action action;
            public Withdraw(Action action) { this.action = action; }
            public void Dispose() => action();
        }

        /// <summary>The user clicks the named button of form.</summary>
        public static void Click(Form form, string buttonName)
        {
            ((IButtonControl)form.Controls.Find(buttonName, true)[0]).PerformClick();
        }

        /// <summary>The control of type T inside form.</summary>
        public static T Find<T>(Control form) where T : Control
        {
            foreach (Control c in form.Controls)
            {
                if (c is T found) return found;
                T inner = Find<T>(c);
                if (inner != null) return inner;
            }
            return null;
        }

        static void Raise(object control, string method, object args)
        {
            MethodInfo raise = control.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance);
            try
            {
                raise.Invoke(control, raise.GetParameters().Length == 2 ? new[] { null, args } : new[] { args });
            }
            catch (TargetInvocationException ex)
            {
                throw ex.InnerException;
            }
        }

        // The engine's native object behind an event or document: answers property reads from Values.
        sealed class NativeObject : RealProxy, IRemotingTypeInfo
        {
            public readonly System.Collections.Generic.Dictionary<string, object> Values = new System.Collections.Generic.Dictionary<string, object>();

            public NativeObject(Type type) : base(type) { }

            public string TypeName { get; set; }

            public bool CanCastTo(Type fromType, object o) => true;

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                string name = call.MethodName.ToLowerInvariant();
                object result = null;
                if (name.StartsWith("set_")) Values[name.Substring(4)] = call.Args[0];
                else if (name.StartsWith("get_")) Values.TryGetValue(name.Substring(4), out result);
                return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
            }
        }
    }
}
