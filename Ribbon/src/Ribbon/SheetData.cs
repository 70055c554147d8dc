/*
 * Row model for one sheet in a bound list. Only IsSelected and AdditionalParameterValue raise
 * PropertyChanged, so the UI updates live for those two alone. The other properties are plain, and
 * a change to them after binding is not shown.
 */
using System.ComponentModel;

namespace Ribbon
{
    public class SheetData : INotifyPropertyChanged
    {
        private bool _isSelected;
        public bool IsSelected
        {
            get => _isSelected;
            set
            {
                // Skipping equal values avoids raising PropertyChanged when a binding writes back
                // the value the property already holds.
                if (_isSelected != value)
                {
                    _isSelected = value;
                    OnPropertyChanged(nameof(IsSelected));
                }
            }
        }
        public string SheetNumber { get; set; }

        public string Name { get; set; }
        public string CurrentRevision { get; set; }
        public string Collection { get; set; }
        /// <summary>
        /// The element id is kept as text.
        /// </summary>
        public string ElementID { get; set; }
        public string ViewType { get; set; }

        private string _additionalParameterValue;
        public string AdditionalParameterValue
        {
            get => _additionalParameterValue;
            set
            {
                if (_additionalParameterValue != value)
                {
                    _additionalParameterValue = value;
                    OnPropertyChanged(nameof(AdditionalParameterValue));
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
