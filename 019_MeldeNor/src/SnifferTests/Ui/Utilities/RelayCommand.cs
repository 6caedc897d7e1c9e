using System;
using System.Windows.Input;

namespace MeldeNor.SnifferTests.Ui.Utilities
{
    /// <summary>
    /// A command that runs a delegate; WPF asks again whether it can run whenever input changes.
    /// </summary>
    public class RelayCommand : ICommand
    {
        private readonly Action<object> execute;
        private readonly Predicate<object> canExecute;

        public RelayCommand(Action<object> execute, Predicate<object> canExecute = null)
        {
            this.execute = execute ?? throw new ArgumentNullException(nameof(execute));
            this.canExecute = canExecute;
        }

        public event EventHandler CanExecuteChanged
        {
            add => CommandManager.RequerySuggested += value;
            remove => CommandManager.RequerySuggested -= value;
        }

        public bool CanExecute(object parameter) => canExecute == null || canExecute(parameter);

        public void Execute(object parameter) => execute(parameter);
    }

    /// <summary>
    /// A command whose parameter is a <typeparamref name="T"/>; any other parameter is passed on as default.
    /// </summary>
    public class RelayCommand<T> : RelayCommand
    {
        public RelayCommand(Action<T> execute, Predicate<T> canExecute = null)
            : base(p => execute(p is T t ? t : default),
                   canExecute == null ? (Predicate<object>)null : p => canExecute(p is T t ? t : default))
        {
        }
    }
}
