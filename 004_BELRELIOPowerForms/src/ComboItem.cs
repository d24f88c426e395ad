namespace BELRELIO.PowerForms
{
    using System.ComponentModel;

    /// <summary>
    /// An entry of a combo or list: the stored Id, the shown Name and any object in Tag. Name and
    /// Id raise PropertyChanged, because editors rename items while they are shown.
    /// </summary>
    public class ComboItem : INotifyPropertyChanged
    {
        private string _Id;
        private string _Name;

        public string Id
        {
            get { return _Id; }
            set { _Id = value; OnPropertyChanged("Id"); }
        }

        public string Name
        {
            get { return _Name; }
            set { _Name = value; OnPropertyChanged("Name"); }
        }

        public object Tag { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        public override string ToString()
        {
            return Name;
        }
    }
}
