// Part of the stand-in browser engine (see stubs/mono-webkit/WebBrowser.vb). Visual Basic can neither
// declare an event whose delegate returns a value, as IWebBrowser.CreateNewWindow's does, nor override
// an event; so this base class holds IWebBrowser's events and leaves every other member to the engine.
using System;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
    public abstract class EngineBase : IWebBrowser
    {
        public abstract bool Load(IntPtr handle, int width, int height);
        public abstract void Shutdown();
        public abstract void FocusIn(FocusOption focus);
        public abstract void FocusOut();
        public abstract void Activate();
        public abstract void Deactivate();
        public abstract void Resize(int width, int height);
        public abstract void Render(byte[] data);
        public abstract void Render(string html);
        public abstract void Render(string html, string uri, string contentType);
        public abstract void ExecuteScript(string script);
        public abstract bool Initialized { get; }
        public abstract IWindow Window { get; }
        public abstract IDocument Document { get; }
        public abstract bool Offline { get; set; }
        public abstract INavigation Navigation { get; }

        /// <summary>
        /// Only LoadStarted and LoadFinished have raisers. A C# event can be invoked only inside
        /// the class that declares it, so an engine deriving from this stub can never fire KeyDown,
        /// Alert, CreateNewWindow or the other IWebBrowser events, which the library's own engine
        /// raises.
        /// </summary>
        protected void OnLoadStarted(LoadStartedEventArgs e) { LoadStarted?.Invoke(this, e); }
        protected void OnLoadFinished(LoadFinishedEventArgs e) { LoadFinished?.Invoke(this, e); }

        public event NodeEventHandler KeyDown;
        public event NodeEventHandler KeyPress;
        public event NodeEventHandler KeyUp;
        public event NodeEventHandler MouseClick;
        public event NodeEventHandler MouseDoubleClick;
        public event NodeEventHandler MouseDown;
        public event NodeEventHandler MouseEnter;
        public event NodeEventHandler MouseLeave;
        public event NodeEventHandler MouseMove;
        public event NodeEventHandler MouseUp;
        public event EventHandler Focus;
        public event CreateNewWindowEventHandler CreateNewWindow;
        public event AlertEventHandler Alert;
        public event LoadStartedEventHandler LoadStarted;
        public event LoadCommitedEventHandler LoadCommited;
        public event ProgressChangedEventHandler ProgressChanged;
        public event LoadFinishedEventHandler LoadFinished;
        public event StatusChangedEventHandler StatusChanged;
        public event SecurityChangedEventHandler SecurityChanged;
        public event ContextMenuEventHandler ContextMenuShown;
        public event NavigationRequestedEventHandler NavigationRequested;
    }
}
