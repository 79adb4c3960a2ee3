/*
 * Two WPF template selectors choose a DataTemplate for each item by its runtime type.
 * ProjectInfoEx items get ProjectTemplate. ProjectInfoDummy items get NoProjectTemplate or
 * SelectProjectsTemplate, depending on their SelectionType. Anything else falls back to
 * DummyTemplate. Both selectors apply identical rules, and their template properties must be
 * assigned before WPF calls SelectTemplate.
 */
using MultiLangDteUtil;
using MultiLangProject;
using System.Windows;
using System.Windows.Controls;

namespace MultiLanguage2017
{
    internal class ProjectListTemplateSelector : DataTemplateSelector
    {
        public DataTemplate ProjectTemplate { get; set; }
        public DataTemplate DummyTemplate { get; set; }
        public DataTemplate NoProjectTemplate { get; set; }
        public DataTemplate SelectProjectsTemplate { get; set; }

        public override DataTemplate SelectTemplate(object item, DependencyObject container) {
            if (item is ProjectInfoEx) {
                return ProjectTemplate;
            }
            else if (item is ProjectInfoDummy dummy) {
                if (dummy.SelectionType == ProjectInfoDummy.enumSelectionType.NoProject) {
                    return NoProjectTemplate;
                }
                else if (dummy.SelectionType == ProjectInfoDummy.enumSelectionType.SelectProjects) {
                    return SelectProjectsTemplate;
                }
            }

            // Reached for null items, items of any other type, and dummies whose SelectionType is
            // neither NoProject nor SelectProjects.
            return DummyTemplate;
        }
    }

    /// <summary>
    /// Same mapping as ProjectListTemplateSelector, but each instance holds its own separately
    /// assigned set of templates.
    /// </summary>
    internal class SelectedItemTemplateSelector : DataTemplateSelector
    {
        public DataTemplate ProjectTemplate { get; set; }
        public DataTemplate DummyTemplate { get; set; }
        public DataTemplate NoProjectTemplate { get; set; }
        public DataTemplate SelectProjectsTemplate { get; set; }

        public override DataTemplate SelectTemplate(object item, DependencyObject container) {
            if (item is ProjectInfoEx) {
                return ProjectTemplate;
            }
            else if (item is ProjectInfoDummy dummy) {
                if (dummy.SelectionType == ProjectInfoDummy.enumSelectionType.NoProject) {
                    return NoProjectTemplate;
                }
                else if (dummy.SelectionType == ProjectInfoDummy.enumSelectionType.SelectProjects) {
                    return SelectProjectsTemplate;
                }
            }

            return DummyTemplate;
        }
    }
}
