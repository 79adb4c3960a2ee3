using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.VisualBasic;
using System.Collections.Generic;
using System.Threading.Tasks;
using MultiLangCommon;



namespace MultiLangCodeParser
{
    public class FormsAndControls
    {
        private FormsAndControlsCS _FormsAndControlsCS = new FormsAndControlsCS();
        private FormsAndControlsVB _FormsAndControlsVB = new FormsAndControlsVB();

        /// <summary>
        /// Collects classes from every document of the project into a single list, in document
        /// order.
        /// </summary>
        public async Task<List<ClassInfo>> GetClassesAsync(Project RoslynProject)
        {
            List<ClassInfo> Infos = new List<ClassInfo>();

            foreach (var RoslynDoc in RoslynProject.Documents)
            {
                // Documents without syntax trees, such as additional files, are skipped.
                if (RoslynDoc.SupportsSyntaxTree)
                {
                    SyntaxTree Tree = await RoslynDoc.GetSyntaxTreeAsync();
                    SyntaxNode Root = await Tree.GetRootAsync();
                    SemanticModel Model = await RoslynDoc.GetSemanticModelAsync();
                    // The language string picks the C# or Visual Basic collector. Any other
                    // language adds nothing.
                    if (Model.Language == "C#") 
                    {
                        await _FormsAndControlsCS.GetClassesAsync(RoslynDoc, Tree, Root, Model, Infos);
                    }
                    else if (Model.Language == "Visual Basic")
                    {
                        await _FormsAndControlsVB.GetClassesAsync(RoslynDoc, Tree, Root, Model, Infos);
                    }
                }
            }

            return Infos;
        }

        /// <summary>
        /// Matches only exact fully qualified base type names. Ribbons count as Winforms controls,
        /// and UWP pages and controls count as WPF windows.
        /// </summary>
        internal static enumFormOrControl UiType(string FullName)
        {
            enumFormOrControl uiType;

            // Winforms
            if (FullName == "System.Windows.Forms.Form")                 // A Winforms form
                uiType = enumFormOrControl.winDotNetForm;
            else if (FullName == "System.Windows.Forms.UserControl")     // A Winforms Control
                uiType = enumFormOrControl.winDotNetControl;

            // Office Ribbons
            else if (FullName == "Microsoft.Office.Tools.Ribbon.OfficeRibbon")  // A VSTO Ribbon
                uiType = enumFormOrControl.winDotNetControl;
            else if (FullName == "AddinExpress.MSO.ADXAddinModule")  // An AddinExpress Ribbon
                uiType = enumFormOrControl.winDotNetControl;

            // ASP.NET
            else if (FullName == "System.Web.UI.Page")                   // A Asp Web form
                uiType = enumFormOrControl.aspNetUserForm;
            else if (FullName == "System.Web.UI.UserControl")            // A Asp ascx control
                uiType = enumFormOrControl.aspNetUserControl;
            else if (FullName == "System.Web.UI.MasterPage")             // A Asp Master page
                uiType = enumFormOrControl.aspNetMasterPage;

            // WPF
            else if (FullName == "System.Windows.Window")                // A Wpf form
                uiType = enumFormOrControl.wpfWindow;
            else if (FullName == "System.Windows.Controls.UserControl")  // A Wpf control
                uiType = enumFormOrControl.wpfUserControl;

            // UWP
            else if (FullName == "Windows.UI.Xaml.Controls.Page")      // A UWP page
                uiType = enumFormOrControl.wpfWindow;
            else if (FullName == "Windows.UI.Xaml.Controls.UserControl")  // A UWP control
                uiType = enumFormOrControl.wpfWindow;

            else
                uiType = enumFormOrControl.undefined;

            return uiType;
        }

        /// <summary>
        /// Walks up the base type chain until a known UI base type is found. For example, MyForm :
        /// BaseForm : Form gives winDotNetForm on the third step. If the chain reaches the top
        /// without a match, the result is undefined.
        /// </summary>
        internal static enumFormOrControl GetFocType(INamedTypeSymbol NamedSymbol)
        {
            enumFormOrControl focType;

            do
            {
                focType = UiType(NamedSymbol.ToString());
                if (focType == enumFormOrControl.undefined)
                    NamedSymbol = NamedSymbol.BaseType;
            }
            while (focType == enumFormOrControl.undefined && NamedSymbol != null);

            return focType;
        }
    }
}
