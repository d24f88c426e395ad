using System;
using System.Windows;
using System.ComponentModel;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms.Controls
{
    /// <summary>
    /// A Picker Item implementation for people, which stores a UserOrGroup, with its name.
    /// It provides properties for implementation of 
    /// INotifyPropertyChanged
    /// </summary>
    public class PeoplePickerItem : INotifyPropertyChanged
    {
        #region Protected Storage
        /// <summary>
        /// Protected storage of the IsSelected field (as we need to raise propertychange) event.
        /// </summary>
        private bool _IsSelected = false;
        /// <summary>
        /// Protected storage of the delete button command, required for implanting ICommand
        /// </summary>
        private DelegateCommand _RemoveButtonCommand;
        #endregion

        /// <summary>
        /// Events raised when the Item is selected or unselected
        /// </summary>
        public event EventHandler SelectedChanged;

        /// <summary>
        /// Descritive name, taken from the UserOrGroup
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Back reference to the UserOrGroup for anyone needing it.
        /// </summary>
        public object Tag { get; set; }

        /// <summary>
        /// Controls whether the selected button is shown.
        /// </summary>
        public bool IsSelected
        {
            get { return _IsSelected; }
            set
            {
                // Stored before notifying so handlers read the new state; both notifications fire
                // even for an unchanged value, and SelectedChanged sends null arguments.
                _IsSelected = value;
                if (SelectedChanged != null)
                    SelectedChanged(this, null);
                OnPropertyChanged("IsSelected");
            }
        }

        /// <summary>
        /// Command for deleting/unselecting the item.
        /// </summary>
        public DelegateCommand RemoveButtonCommand
        {
            get
            {
                // Built on first use and then reused, so the button always binds to one command.
                if (_RemoveButtonCommand == null)
                    _RemoveButtonCommand = new DelegateCommand(this.DeleteItem, this.CanDeleteItem);
                return _RemoveButtonCommand;
            }
        }

        /// <summary>
        /// Determines whether the item can be deleted; always true.
        /// </summary>
        /// <param name="parameter"></param>
        /// <returns></returns>
        private bool CanDeleteItem(object parameter)
        {
            // Keeps the remove button always enabled.
            return true;
        }

        /// <summary>
        /// Delete the item when the button is clicked.
        /// In this case we unhook from the item, but don't actually delete it (in case the item is part of reusable 
        /// list.
        /// </summary>
        /// <param name="parameter"></param>
        private void DeleteItem(object parameter)
        {
            // Only clears the selection; the entry stays in its list, and SelectedChanged lets
            // listeners drop it from what is selected.
            IsSelected = false;
        }

        /// <summary>
        /// Create a new PeoplePickerItem
        /// </summary>
        public PeoplePickerItem()
        {
        }

        /// <summary>
        /// Get a new picker item from a user or group.
        /// By default the controls are set to sensible defaults.
        /// </summary>
        public PeoplePickerItem(UserOrGroup li)
        {
            // li must not be null; Name is copied from it once and does not follow later changes
            // to li.Name.
            Name = li.Name;
            // No handler can be attached during construction, so nothing is notified here.
            IsSelected = false;
            Tag = li;

        }

        /// <summary>
        /// Standard implemantion of INotifyPropertyChanged
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Standard implemantion of INotifyPropertyChanged
        /// </summary>
        /// <param name="propName"></param>
        private void OnPropertyChanged(string propName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propName));
        }
    }

}
