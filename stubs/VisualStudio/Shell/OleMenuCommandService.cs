// Stand-in for Visual Studio: the package's menu command service; the host runs commands through GlobalInvoke.
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;

namespace Microsoft.VisualStudio.Shell
{
    public class OleMenuCommandService : IMenuCommandService
    {
        private readonly Dictionary<CommandID, MenuCommand> _commands = new Dictionary<CommandID, MenuCommand>();

        public OleMenuCommandService(IServiceProvider serviceProvider)
        {
        }

        public void AddCommand(MenuCommand command) => _commands[command.CommandID] = command;

        public void RemoveCommand(MenuCommand command) => _commands.Remove(command.CommandID);

        public MenuCommand FindCommand(CommandID commandID) => _commands.TryGetValue(commandID, out var c) ? c : null;

        public bool GlobalInvoke(CommandID commandID)
        {
            var command = FindCommand(commandID);
            if (command == null || !command.Enabled)
                return false;
            command.Invoke();
            return true;
        }

        /// <summary>The registered commands, in no set order.</summary>
        public IEnumerable<MenuCommand> Commands => _commands.Values;

        /// <summary>
        /// Verbs and context menus throw here, while Visual Studio's service, built on the
        /// framework's MenuCommandService, supports them.
        /// </summary>
        public DesignerVerbCollection Verbs => throw new NotImplementedException();
        public void AddVerb(DesignerVerb verb) => throw new NotImplementedException();
        public void RemoveVerb(DesignerVerb verb) => throw new NotImplementedException();
        public void ShowContextMenu(CommandID menuID, int x, int y) => throw new NotImplementedException();
    }
}
