// Stand-in for the CAD host's runtime layer (Autodesk.AutoCAD.Runtime): command registration attributes,
// the extension-application interface, the host's exception and error codes, and the root of its object tree.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    /// <summary>Root of the host's object tree.</summary>
    public abstract partial class RXObject : IDisposable
    {
        /// <summary>
        /// Dispose does nothing in this stub; in the host, disposing a wrapper lets go of the
        /// native object behind it, and deletes that object when the wrapper owns it.
        /// </summary>
        public virtual void Dispose() { }
    }

    [Flags]
    public enum CommandFlags
    {
        Modal = 0,
        Transparent = 1,
        UsePickSet = 2,
        Redraw = 4,
        NoPerspective = 8,
        NoMultiple = 16,
        NoTileMode = 32,
        NoPaperSpace = 64,
        NoOem = 256,
        Undefined = 512,
        InProgress = 1024,
        Defun = 2048,
        NoNewStack = 65536,
        NoInternalLock = 131072,
        DocReadLock = 524288,
        DocExclusiveLock = 1048576,
        Session = 2097152,
        Interruptible = 4194304,
        NoHistory = 8388608,
        NoUndoMarker = 16777216,
        NoBlockEditor = 33554432,
    }

    /// <summary>Names a method the host runs as a command.</summary>
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed partial class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) : this(null, globalName, null, CommandFlags.Modal) { }
        public CommandMethodAttribute(string globalName, CommandFlags flags) : this(null, globalName, null, flags) { }
        public CommandMethodAttribute(string groupName, string globalName, CommandFlags flags) : this(groupName, globalName, null, flags) { }
        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags)
        {
            GroupName = groupName; GlobalName = globalName; LocalizedNameId = localizedNameId; Flags = flags;
        }
        public string GroupName { get; }
        public string GlobalName { get; }
        public string LocalizedNameId { get; }
        public CommandFlags Flags { get; }
    }

    /// <summary>When an assembly names command classes, only those are searched for commands.</summary>
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed partial class CommandClassAttribute : Attribute
    {
        public CommandClassAttribute(Type type) { Type = type; }
        public Type Type { get; }
    }

    public partial interface IExtensionApplication
    {
        void Initialize();
        void Terminate();
    }

    /// <summary>
    /// This stub has only a few of the host's statuses, numbered in order from OK. Code that stores
    /// or compares the numeric values can see other numbers than the host gives, so compare
    /// statuses by name.
    /// </summary>
    public enum ErrorStatus
    {
        OK = 0,
        NotImplementedYet,
        InvalidInput,
        KeyNotFound,
        DuplicateKey,
        NullObjectId,
        UnknownHandle,
        WasErased,
        NotOpenForWrite,
        WrongDatabase,
        WrongObjectType,
        InvalidIndex,
        NotInDatabase,
        AlreadyInDb,
        NoActiveTransactions,
        UserBreak,
        FileNotFound,
    }

    /// <summary>The host's exception: an error status and a message.</summary>
    [Serializable]
    public partial class Exception : System.Exception
    {
        public Exception() : this(ErrorStatus.OK) { }
        public Exception(ErrorStatus errorStatus) : base("e" + errorStatus) { ErrorStatus = errorStatus; }
        public Exception(ErrorStatus errorStatus, string message) : base(message) { ErrorStatus = errorStatus; }
        public Exception(ErrorStatus errorStatus, string message, System.Exception innerException) : base(message, innerException) { ErrorStatus = errorStatus; }
        public ErrorStatus ErrorStatus { get; }
    }
}
