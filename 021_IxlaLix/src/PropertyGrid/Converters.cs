using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;

namespace IxlaLix.PropertyGrid.Converter
{
    /// <summary>
    /// A key chosen from a fixed set of options, shown in a property grid by the option's text.
    /// </summary>
    public class DictionaryValue
    {
        public DictionaryValue(int value, Dictionary<int, string> options)
        {
            Value = value;
            Options = options;
        }

        public int Value { get; }
        public Dictionary<int, string> Options { get; }

        public override string ToString()
        {
            string text;
            return Options.TryGetValue(Value, out text) ? text : Value.ToString(CultureInfo.InvariantCulture);
        }
    }

    /// <summary>
    /// Shows a DictionaryValue as its option's text and offers the other options in a list.
    /// </summary>
    public class DictionaryConverter : TypeConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context) { return true; }
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context) { return true; }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            var current = context?.PropertyDescriptor?.GetValue(context.Instance) as DictionaryValue;
            if (current == null) return new StandardValuesCollection(new object[0]);
            return new StandardValuesCollection(current.Options.Keys.Select(k => new DictionaryValue(k, current.Options)).ToArray());
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            var text = value as string;
            if (text == null) return base.ConvertFrom(context, culture, value);
            var current = context?.PropertyDescriptor?.GetValue(context.Instance) as DictionaryValue;
            if (current == null) throw new NotSupportedException("No options to choose from.");
            foreach (var option in current.Options)
            {
                if (option.Value == text) return new DictionaryValue(option.Key, current.Options);
            }
            throw new FormatException($"'{text}' is not one of the options.");
        }
    }

    /// <summary>
    /// The bounds, inclusive, of an Integer property.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class Int32RangeConverterAttribute : Attribute
    {
        public Int32RangeConverterAttribute(int from, int to)
        {
            From = from;
            To = to;
        }

        public int From { get; }
        public int To { get; }
    }

    /// <summary>
    /// Converts text to an Integer within the property's Int32RangeConverter bounds.
    /// </summary>
    public class Int32RangeConverter : Int32Converter
    {
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            int result = (int)base.ConvertFrom(context, culture, value);
            var range = context?.PropertyDescriptor?.Attributes[typeof(Int32RangeConverterAttribute)] as Int32RangeConverterAttribute;
            if (range != null && (result < range.From || result > range.To))
                throw new ArgumentOutOfRangeException(nameof(value), $"Value must be between {range.From} and {range.To}.");
            return result;
        }
    }

    /// <summary>
    /// The bounds, inclusive, and the step of a Double property.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class DoubleRangeConverterAttribute : Attribute
    {
        public DoubleRangeConverterAttribute(double min, double max, double step)
        {
            Min = min;
            Max = max;
            Step = step;
        }

        public double Min { get; }
        public double Max { get; }
        public double Step { get; }
    }

    /// <summary>
    /// Converts text to a Double within the property's DoubleRangeConverter bounds, rounded to its step.
    /// </summary>
    public class DoubleRangeConverter : DoubleConverter
    {
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            double result = (double)base.ConvertFrom(context, culture, value);
            var range = context?.PropertyDescriptor?.Attributes[typeof(DoubleRangeConverterAttribute)] as DoubleRangeConverterAttribute;
            if (range == null) return result;
            if (result < range.Min || result > range.Max)
                throw new ArgumentOutOfRangeException(nameof(value), $"Value must be between {range.Min} and {range.Max}.");
            return range.Step > 0 ? Math.Round(result / range.Step) * range.Step : result;
        }
    }

    /// <summary>
    /// Shows the value but takes no typed text, so the property is changed through its editor only.
    /// </summary>
    public class DummyConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return false;
        }
    }

    /// <summary>
    /// Shows a list of "antenna,power" pairs on one line; the pairs are changed through their editor.
    /// </summary>
    public class FwKeyPairConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return false;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            var pairs = value as IEnumerable<string>;
            if (destinationType == typeof(string) && pairs != null) return string.Join("; ", pairs);
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
}
