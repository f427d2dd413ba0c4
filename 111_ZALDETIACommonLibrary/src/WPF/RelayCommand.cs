// RelayCommand, used by 214, 132, 031 and 139: a WPF command that runs the given action, when the optional check allows
// it.
using System;
using System.Windows.Input;

namespace ZALDETIA.CommonLibrary.WPF
{
    /// <summary>
    /// CanExecuteChanged is forwarded to CommandManager.RequerySuggested, so WPF re-asks CanExecute
    /// on its own requery; a view model refreshes it with
    /// CommandManager.InvalidateRequerySuggested.
    /// </summary>
    public class RelayCommand : ICommand
    {
        private readonly Action m_oExecute;
        /// <summary>
        /// Null means the command is always enabled.
        /// </summary>
        private readonly Func<bool> m_oCanExecute;

        public RelayCommand(Action execute) : this(execute, null)
        {
        }

        public RelayCommand(Action execute, Func<bool> canExecute)
        {
            m_oExecute = execute;
            m_oCanExecute = canExecute;
        }

        public event EventHandler CanExecuteChanged
        {
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        public bool CanExecute(object parameter)
        {
            // The parameter is ignored; without a check this always returns true.
            return m_oCanExecute == null || m_oCanExecute();
        }

        public void Execute(object parameter)
        {
            // Execute does not consult CanExecute, so calling it directly runs the action even
            // while the check returns false.
            m_oExecute();
        }
    }

    /// <summary>The command with a parameter of its own type (031's part selector).</summary>
    public class RelayCommand<T> : ICommand
    {
        private readonly Action<T> m_oExecute;
        private readonly Predicate<T> m_oCanExecute;

        public RelayCommand(Action<T> execute) : this(execute, null)
        {
        }

        public RelayCommand(Action<T> execute, Predicate<T> canExecute)
        {
            m_oExecute = execute;
            m_oCanExecute = canExecute;
        }

        public event EventHandler CanExecuteChanged
        {
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        public bool CanExecute(object parameter)
        {
            // The parameter must be a T, or null when T is a reference type; any other type throws
            // InvalidCastException here.
            return m_oCanExecute == null || m_oCanExecute((T)parameter);
        }

        public void Execute(object parameter)
        {
            // The same cast as CanExecute, and again no check is made before the action runs.
            m_oExecute((T)parameter);
        }
    }
}
