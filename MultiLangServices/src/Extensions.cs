using System;
using System.Runtime.CompilerServices;
using Microsoft.CodeAnalysis;

namespace MultiLangServices
{
    public class AnalzerEventArgs : EventArgs
    {
        public string ProjectFile { get; set; }
        public string SourceFile { get; set; }

        public SyntaxNode Node { get; set; }
        public int StringID { get; set; }

        public string NewNodeString { get; set; }

        public AnalyzerEventType EventType { get; set; }
    }
 
    public class CodeAnalyzerEvents
    {
        /// <summary>
        /// Events are raised synchronously on the caller's thread, and each handler sees the same
        /// args instance.
        /// </summary>
        public delegate void AnalyzerEventHandler(object sender, AnalzerEventArgs args);
        public event AnalyzerEventHandler CodeAnalyzerEvent;

        public void RaiseResourceInsertedEvent(string projectFile,
                                            string sourceFile, 
                                            SyntaxNode declaration, 
                                            int stringid, 
                                            string newnodestring)
        {
            // The args are built only when someone is subscribed.
            if (CodeAnalyzerEvent != null)
            {
                AnalzerEventArgs args = new AnalzerEventArgs();
                args.ProjectFile = projectFile;
                args.SourceFile = sourceFile;
                args.Node = declaration;
                args.StringID = stringid;
                args.NewNodeString = newnodestring;
                args.EventType = AnalyzerEventType.ResourceInserted;
                CodeAnalyzerEvent(this, args);
            }
        }
        public void RaiseMlStringInsertedEvent(string projectFile,
                                            string sourceFile, 
                                            SyntaxNode declaration, 
                                            int stringid, 
                                            string newnodestring)
        {
            if (CodeAnalyzerEvent != null)
            {
                AnalzerEventArgs args = new AnalzerEventArgs();
                args.ProjectFile = projectFile;
                args.SourceFile = sourceFile;
                args.Node = declaration;
                args.StringID = stringid;
                args.NewNodeString = newnodestring;
                args.EventType = AnalyzerEventType.MLStringInserted;
                CodeAnalyzerEvent(this, args);
            }
        }
        /// <summary>
        /// StringID -1 marks that no resource string is involved. The event type comes from the
        /// caller instead of being fixed.
        /// </summary>
        public void RaiseStringHiddenEvent(string projectFile,
                                            string sourceFile, 
                                            SyntaxNode declaration, 
                                            string newnodestring,
                                            AnalyzerEventType eventType)
        {
            if (CodeAnalyzerEvent != null)
            {
                AnalzerEventArgs args = new AnalzerEventArgs();
                args.ProjectFile = projectFile;
                args.SourceFile = sourceFile;
                args.Node = declaration;
                args.StringID = -1;
                args.NewNodeString = newnodestring;
                args.EventType = eventType;
                CodeAnalyzerEvent(this, args);
            }
        }
    }
}
