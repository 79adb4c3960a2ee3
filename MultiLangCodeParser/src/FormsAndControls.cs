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
                uiType = enumFormOrControl.Form;
            else if (FullName == "System.Windows.Forms.UserControl")     // A Winforms Control
                uiType = enumFormOrControl.Control;

            // Office Ribbons
            else if (FullName == "Microsoft.Office.Tools.Ribbon.OfficeRibbon")  // A VSTO Ribbon
                uiType = enumFormOrControl.Control;
            else if (FullName == "AddinExpress.MSO.ADXAddinModule")  // An AddinExpress Ribbon
                uiType = enumFormOrControl.Control;

            // ASP.NET
            else if (FullName == "System.Web.UI.Page")                   // A Asp Web form
                uiType = enumFormOrControl.WebPage;
            else if (FullName == "System.Web.UI.UserControl")            // A Asp ascx control
                uiType = enumFormOrControl.WebControl;
            else if (FullName == "System.Web.UI.MasterPage")             // A Asp Master page
                uiType = enumFormOrControl.MasterPage;

            // WPF
            else if (FullName == "System.Windows.Window")                // A Wpf form
                uiType = enumFormOrControl.Window;
            else if (FullName == "System.Windows.Controls.UserControl")  // A Wpf control
                uiType = enumFormOrControl.WpfUserControl;

            // UWP
            else if (FullName == "Windows.UI.Xaml.Controls.Page")      // A UWP page
                uiType = enumFormOrControl.Window;
            else if (FullName == "Windows.UI.Xaml.Controls.UserControl")  // A UWP control
                uiType = enumFormOrControl.Window;

            else
                uiType = enumFormOrControl.NoneOfThem;

            return uiType;
        }

        /// <summary>
        /// Walks up the base type chain until a known UI base type is found. For example, MyForm :
        /// BaseForm : Form gives Form on the third step. If the chain reaches the top
        /// without a match, the result is NoneOfThem.
        /// </summary>
        internal static enumFormOrControl GetFocType(INamedTypeSymbol NamedSymbol)
        {
            enumFormOrControl focType;

            do
            {
                focType = UiType(NamedSymbol.ToString());
                if (focType == enumFormOrControl.NoneOfThem)
                    NamedSymbol = NamedSymbol.BaseType;
            }
            while (focType == enumFormOrControl.NoneOfThem && NamedSymbol != null);

            return focType;
        }
    }
}
