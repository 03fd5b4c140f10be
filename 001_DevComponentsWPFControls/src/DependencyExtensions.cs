namespace DevComponents.WPF.Controls
{
    using System;
    using System.Windows;
    using System.Windows.Data;
    using System.Windows.Media;

    public static class DependencyExtensions
    {
        /// <summary>
        /// True when nothing has given the property a value on obj (no local, current, style,
        /// inherited, bound or animated value), so it holds its default; with nullIsUnset, a null
        /// value counts as unset too.
        /// </summary>
        public static bool IsUnsetValue(this DependencyProperty property, DependencyObject obj, bool nullIsUnset)
        {
            ValueSource source = DependencyPropertyHelper.GetValueSource(obj, property);
            if ((source.BaseValueSource == BaseValueSource.Default) && !source.IsCurrent && !source.IsAnimated)
            {
                return true;
            }
            return (nullIsUnset && (obj.GetValue(property) == null));
        }

        /// <summary>
        /// The first element of type T below obj in the visual tree, depth first, that matches
        /// predicate; a null predicate matches any.
        /// </summary>
        public static T GetFirstDescendent<T>(this DependencyObject obj, Func<T, bool> predicate) where T : DependencyObject
        {
            int count = VisualTreeHelper.GetChildrenCount(obj);
            for (int i = 0; i < count; i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(obj, i);
                T match = child as T;
                if ((match != null) && ((predicate == null) || predicate(match)))
                {
                    return match;
                }
                match = child.GetFirstDescendent<T>(predicate);
                if (match != null)
                {
                    return match;
                }
            }
            return null;
        }

        /// <summary>
        /// Binds targetProperty on target to sourceProperty on source.
        /// </summary>
        public static BindingExpressionBase Bind(this DependencyObject target, DependencyProperty targetProperty, object source, DependencyProperty sourceProperty, BindingMode mode, IValueConverter converter, object converterParameter, UpdateSourceTrigger updateSourceTrigger, bool validatesOnDataErrors, bool validatesOnExceptions, bool notifyOnValidationError, string stringFormat)
        {
            Binding binding = new Binding
            {
                Source = source,
                Path = new PropertyPath(sourceProperty),
                Mode = mode,
                Converter = converter,
                ConverterParameter = converterParameter,
                UpdateSourceTrigger = updateSourceTrigger,
                ValidatesOnDataErrors = validatesOnDataErrors,
                ValidatesOnExceptions = validatesOnExceptions,
                NotifyOnValidationError = notifyOnValidationError,
                StringFormat = stringFormat
            };
            return BindingOperations.SetBinding(target, targetProperty, binding);
        }
    }
}
