/*
 * Base class for one-way value converters: each concrete type T gets one shared instance through
 * Default, created on first access, and ConvertBack throws NotImplementedException unless
 * overridden.
 */
namespace DevComponents.WPF.Controls
{
    using System;
    using System.Globalization;
    using System.Windows.Data;

    public abstract class ValueConverterBase<T> : IValueConverter
    {
        private static T _Default;

        protected ValueConverterBase()
        {
        }

        public static T Default
        {
            get
            {
                if (_Default == null)
                {
                    // Activator.CreateInstance<T> needs a public parameterless constructor on T.
                    _Default = Activator.CreateInstance<T>();
                }
                return _Default;
            }
        }

        public abstract object Convert(object value, Type targetType, object parameter, CultureInfo culture);

        public virtual object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
