/*
 * Hosts the project properties dialog: the constructor puts the project into edit mode before
 * binding a view model to it, and closing the window commits the edits when DialogResult is true
 * or cancels them otherwise.
 */
using System;
using System.Windows;
using Microsoft.VisualStudio.Shell;
using MultiLangDteUtil;

namespace MultiLangProject
{
    /// <summary>
    /// Interaction logic for ProjectProperties.xaml
    /// </summary>
    public partial class ProjectProperties : Window
    {
        private ProjectPropertiesViewModel _vm;

        public ProjectProperties(ProjectInfoEx ml_project)
        {
            InitializeComponent();
            // BeginEdit must precede the view model's creation so every change made through the
            // bindings belongs to the edit that OnClosed later ends or cancels.
            ml_project.BeginEdit();
            _vm = new ProjectPropertiesViewModel(this, ml_project);
            this.DataContext = _vm;
        }

        protected override async void OnClosed(EventArgs e)
        {
            base.OnClosed(e);
            if (this.DialogResult == true)
                await _vm.MLProject.EndEditAsync();
            else
                _vm.MLProject.CancelEdit();
        }

        /// <summary>
        /// Lets the caller read the storage choice after the dialog returns.
        /// </summary>
        public MultiLangServices.enumProjectStorage NewProjectStorage { get { return _vm.NewProjectStorage; }  }
    }
}
