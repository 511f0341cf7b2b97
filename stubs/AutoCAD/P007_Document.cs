// Stand-in for the CAD host's command events of a document (Autodesk.AutoCAD.ApplicationServices) as 007 uses
// them; the host session raises them around each command.
using System;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public partial class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(string globalCommandName) { GlobalCommandName = globalCommandName; }
        public string GlobalCommandName { get; }
    }

    public delegate void CommandEventHandler(object sender, CommandEventArgs e);

    public sealed partial class Document
    {
        public event CommandEventHandler CommandEnded;
        public event CommandEventHandler CommandCancelled;

        /// <summary>After a command: CommandEnded when it returned, CommandCancelled when it failed.</summary>
        partial void OnCommandEnded(string globalName, bool cancelled) =>
            (cancelled ? CommandCancelled : CommandEnded)?.Invoke(this, new CommandEventArgs(globalName.ToUpperInvariant()));
    }
}
