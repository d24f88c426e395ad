using System;
using System.Collections.Generic;
using System.Windows;
using System.ComponentModel;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms.Controls
{
    /// <summary>
    /// A generic Picker Item implementation, which allows to store a GenericListItem, with a name controlled by the 
    /// display member parameter.
    /// It exposes further fields, allows to specify custom resizing of the columns and provides properties for implementation of 
    /// INotifyPropertyChanged
    /// </summary>
    public class PickerItem : INotifyPropertyChanged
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
        /// <summary>
        /// Protected storage of the column widths.
        /// </summary>
        private GridLength _ColumnWidth1 = new GridLength(1, GridUnitType.Star);
        /// <summary>
        /// The name column takes whatever width is left, while the other three size to their
        /// content; the 1 has no effect for Auto.
        /// </summary>
        private GridLength _ColumnWidth2 = new GridLength(1, GridUnitType.Auto);
        private GridLength _ColumnWidth3 = new GridLength(1, GridUnitType.Auto);
        private GridLength _ColumnWidth4 = new GridLength(1, GridUnitType.Auto);
        #endregion

        /// <summary>
        /// Events raised when the Item is selected or unselected
        /// </summary>
        public event EventHandler SelectedChanged;

        /// <summary>
        /// Descritive name, broken out from the GenericListItem with the display field being the name
        /// </summary>
        public string Name { get; set; }
        /// <summary>
        /// Text for the 2nd column
        /// </summary>
        public string Field2 { get; set; }
        /// <summary>
        /// Text for the 3rd column
        /// </summary>
        public string Field3 { get; set; }
        /// <summary>
        /// Text for the 4th column
        /// </summary>
        public string Field4 { get; set; }
        /// <summary>
        /// Width for the Name column (name field)
        /// </summary>
        public GridLength ColumnWidth1 { get { return _ColumnWidth1; } set { _ColumnWidth1 = value; } }
        /// <summary>
        /// Width for the 2nd column
        /// </summary>
        public GridLength ColumnWidth2 { get { return _ColumnWidth2; } set { _ColumnWidth2 = value; } }
        /// <summary>
        /// Width for the 3rd column
        /// </summary>
        public GridLength ColumnWidth3 { get { return _ColumnWidth3; } set { _ColumnWidth3 = value; } }
        /// <summary>
        /// Width for the 4th column
        /// </summary>
        public GridLength ColumnWidth4 { get { return _ColumnWidth4; } set { _ColumnWidth4 = value; } }
        /// <summary>
        /// Back reference to the GenericListItem for anyone needing it.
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
                // The value is stored before notifying, so handlers that read IsSelected see the
                // new state.
                _IsSelected = value;
                // Both notifications fire on every set, even when the value does not change, and
                // SelectedChanged passes null arguments, so handlers must not read e.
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
                // Created once and then reused, so every binding gets the same command instance.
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
            // The remove button is therefore never disabled.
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
            // The item stays in its list and only its selection is cleared; listeners learn of it
            // through SelectedChanged and the IsSelected change notification.
            IsSelected = false;
        }

        /// <summary>
        /// Create a new PickerItem
        /// </summary>
        public PickerItem()
        {
        }

        /// <summary>
        /// Get a new picker item from the generic List Item and associated display member.
        /// By default the controls are set to sensible defaults.
        /// </summary>
        /// <param name="li"></param>
        /// <param name="displayMember"></param>
        public PickerItem(GenericListItem li, string displayMember)
        {
            // li must not be null. The name is read once here, so later changes to li do not
            // update Name.
            Name = li.GetValue(displayMember);
            // No handler can be attached yet during construction, so nothing is notified; this
            // only fixes the unselected start state.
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
