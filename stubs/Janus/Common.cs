// Stands in for the Janus.Windows.Common, Janus.Windows.Common.Layouts types and marks the
// import-only namespaces Janus.Data, Janus.Windows, Janus.Windows.CalendarCombo and
// Janus.Windows.CommandBars. It is not them.
using System;
using System.Collections.ObjectModel;

namespace Janus.Windows.Common
{
    // A list that tells its owner when items are added or removed.
    public class JanusCollection<T> : Collection<T>
    {
        internal Action<T> ItemAdded;
        internal Action Changed;

        public void AddRange(T[] items)
        {
            foreach (T item in items)
                Add(item);
        }

        protected override void InsertItem(int index, T item)
        {
            base.InsertItem(index, item);
            ItemAdded?.Invoke(item);
            Changed?.Invoke();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            Changed?.Invoke();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            Changed?.Invoke();
        }
    }

    public class ColorSchemeChangedEventArgs : EventArgs
    {
        public ColorSchemeChangedEventArgs(string colorScheme) { ColorScheme = colorScheme; }
        public string ColorScheme { get; }
    }

    /// <summary>
    /// Setting DefaultColorScheme here only stores the name and raises ColorSchemeChanged, and no
    /// control is restyled, whereas the Janus manager applies its color scheme to the controls it
    /// styles.
    /// </summary>
    public class VisualStyleManager
    {
        private string defaultColorScheme = "";

        public event EventHandler<ColorSchemeChangedEventArgs> ColorSchemeChanged;

        // Changing the scheme raises ColorSchemeChanged.
        public string DefaultColorScheme
        {
            get => defaultColorScheme;
            set
            {
                value = value ?? "";
                if (value == defaultColorScheme) return;
                defaultColorScheme = value;
                ColorSchemeChanged?.Invoke(this, new ColorSchemeChangedEventArgs(value));
            }
        }
    }
}

namespace Janus.Windows.Common.Layouts
{
    public class JanusLayoutReference
    {
        public JanusLayoutReference(string referencePath) { ReferencePath = referencePath; }
        public string ReferencePath { get; }
        public object Instance { get; set; }
    }
}

namespace Janus.Data
{
    public static class JanusDataNamespaceMarker { }
}

namespace Janus.Windows
{
    public static class JanusWindowsNamespaceMarker { }
}

namespace Janus.Windows.CalendarCombo
{
    public static class CalendarComboNamespaceMarker { }
}

namespace Janus.Windows.CommandBars
{
    public static class CommandBarsNamespaceMarker { }
}
