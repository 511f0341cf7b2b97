// Stand-in for the CAD host's application layer (Autodesk.AutoCAD.ApplicationServices and .Core): the open
// documents, their events, system variables and document locks, as 005, 006 and 007 use them. The documents
// are opened and closed by the host program through HostSession.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static partial class Application
    {
        private static readonly Dictionary<string, object> sysvars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            ["CANNOSCALEVALUE"] = 1.0,
        };

        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();

        public static event EventHandler QuitWillStart;
        internal static void RaiseQuitWillStart() => QuitWillStart?.Invoke(null, EventArgs.Empty);

        /// <summary>The value of a system variable; an unknown name throws (eInvalidInput).</summary>
        public static object GetSystemVariable(string name) =>
            sysvars.TryGetValue(name, out object v) ? v : throw new Exception(ErrorStatus.InvalidInput, name);

        public static void SetSystemVariable(string name, object value)
        {
            sysvars[name] = value;
            DocumentManager.MdiActiveDocument?.Database.RaiseSystemVariableChanged(name);
        }

        /// <summary>Nothing is drawn on screen.</summary>
        public static void UpdateScreen() { }

        /// <summary>There is no help viewer: the request is written to the output.</summary>
        public static void InvokeHelp(string helpFile, string helpTopic) => HostSession.Out.WriteLine("Help: " + helpFile + " " + helpTopic);

        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.Form formToShow) => formToShow.ShowDialog();
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    /// <summary>The same application object as Core.Application.</summary>
    public static partial class Application
    {
        public static DocumentCollection DocumentManager => Core.Application.DocumentManager;
        public static event EventHandler QuitWillStart { add => Core.Application.QuitWillStart += value; remove => Core.Application.QuitWillStart -= value; }
        public static object GetSystemVariable(string name) => Core.Application.GetSystemVariable(name);
        public static void SetSystemVariable(string name, object value) => Core.Application.SetSystemVariable(name, value);
        public static void UpdateScreen() => Core.Application.UpdateScreen();
        public static void InvokeHelp(string helpFile, string helpTopic) => Core.Application.InvokeHelp(helpFile, helpTopic);
        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.Form formToShow) => Core.Application.ShowModalDialog(formToShow);
    }

    public partial class DocumentCollectionEventArgs : EventArgs
    {
        public DocumentCollectionEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }
    public partial class DocumentDestroyedEventArgs : EventArgs
    {
        public DocumentDestroyedEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; }
    }
    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);
    public delegate void DocumentDestroyedEventHandler(object sender, DocumentDestroyedEventArgs e);

    /// <summary>The open documents; the host program opens and closes them through HostSession.</summary>
    public sealed partial class DocumentCollection : IEnumerable
    {
        internal readonly List<Document> docs = new List<Document>();
        private Document active;

        public int Count => docs.Count;
        public IEnumerator GetEnumerator() => docs.ToList().GetEnumerator();

        public Document MdiActiveDocument
        {
            get => active;
            set
            {
                if (value == active) return;
                active = value;
                if (value != null) DocumentBecameCurrent?.Invoke(this, new DocumentCollectionEventArgs(value));
            }
        }

        public event DocumentCollectionEventHandler DocumentCreated;
        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
        public event DocumentDestroyedEventHandler DocumentDestroyed;
        public event DocumentCollectionEventHandler DocumentBecameCurrent;

        internal void Add(Document doc)
        {
            docs.Add(doc);
            DocumentCreated?.Invoke(this, new DocumentCollectionEventArgs(doc));
            MdiActiveDocument = doc;
        }

        internal void Close(Document doc)
        {
            DocumentToBeDestroyed?.Invoke(this, new DocumentCollectionEventArgs(doc));
            docs.Remove(doc);
            if (active == doc) MdiActiveDocument = docs.LastOrDefault();
            DocumentDestroyed?.Invoke(this, new DocumentDestroyedEventArgs(doc.Name));
        }
    }

    /// <summary>An open drawing: its database and its command line (Editor).</summary>
    public sealed partial class Document
    {
        internal Document(Database database, string name)
        {
            Database = database;
            Name = name;
            Editor = new Editor(this);
        }

        public Database Database { get; }
        public Editor Editor { get; }
        public string Name { get; }
        public DatabaseServices.TransactionManager TransactionManager => Database.TransactionManager;
        public bool IsActive => Core.Application.DocumentManager.MdiActiveDocument == this;

        public DocumentLock LockDocument() => new DocumentLock();
        public DocumentLock LockDocument(DocumentLockMode lockMode, string globalCommandName, string localCommandName, bool promptIfFails) => new DocumentLock();

        /// <summary>Queues the text (commands and answers, each ended by a space or new line) to run after the
        /// current command, as if typed.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand) => HostSession.Send(command);

        /// <summary>Called by the session when a command has ended (cancelled: it failed); a plug-in's file may
        /// implement OnCommandEnded to raise the document's command events.</summary>
        internal void CommandDone(string globalName, bool cancelled) => OnCommandEnded(globalName, cancelled);
        partial void OnCommandEnded(string globalName, bool cancelled);
    }

    /// <summary>There is one user and one thread of commands: the lock only marks the scope.</summary>
    public sealed partial class DocumentLock : IDisposable
    {
        public void Dispose() { }
    }

    public enum DocumentLockMode
    {
        NotLocked = 0,
        AutoWrite = 1,
        NotLockedReadWrite = 2,
        Write = 4,
        ProtectedAutoWrite = 20,
        Read = 32,
        ExclusiveWrite = 64,
    }
}
