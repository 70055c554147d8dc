/*
 * A one-way WPF value converter that subtracts a margin from a width.
 */
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace Ribbon
{
    public class WidthMinusMarginConverter : IValueConverter
    {
        public object Convert(object value, System.Type targetType, object parameter, CultureInfo culture)
        {
            if (value is double w)
            {
                // default margin = 160 (for Sheet Number + Name)
                double margin = 160;
                // The parameter is parsed with the current culture. Width 500 with parameter "200"
                // gives 300; with no parameter or an unparsable one it gives 340. Widths below the
                // margin give negative results.
                if (parameter != null && double.TryParse(parameter.ToString(), out double m))
                    margin = m;

                return w - margin;
            }
            return value;
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, CultureInfo culture)
        {
            throw new System.NotSupportedException();
        }
    }
}
