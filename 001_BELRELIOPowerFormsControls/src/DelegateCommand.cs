/*
 * Adapts an execute delegate and a can-execute predicate to the ICommand interface so bound
 * controls can call them.
 */
namespace BELRELIO.PowerForms.Controls
{
    using System;
    using System.Windows;
    using System.Windows.Input;

    public class DelegateCommand : ICommand
    {
        private Func<object, bool> canExecuteFunc;

        private Action<object> ExecuteAction;

        public DelegateCommand(Action<object> executeAction, Func<object, bool> canExecute)
        {
            this.ExecuteAction = executeAction;
            this.canExecuteFunc = canExecute;
        }

        /// <summary>
        /// A null parameter counts as executable without consulting the predicate; any other
        /// parameter is passed to the predicate, which decides.
        /// </summary>
        public bool CanExecute(object parameter)
        {
            if (parameter == null)
            {
                return true;
            }
            return this.canExecuteFunc.Invoke(parameter);
        }

        public event EventHandler CanExecuteChanged;

        public void Execute(object parameter)
        {
            // When no execute action was supplied, Execute does nothing.
            if (this.ExecuteAction != null)
            {
                this.ExecuteAction.Invoke(parameter);
            }
        }
    }
}
