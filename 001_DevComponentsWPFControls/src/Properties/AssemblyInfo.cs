using System.Windows;

// Generic.xaml in Themes holds the default style and the resources that AdvTextBox looks up by
// key; there are no theme-specific dictionaries.
[assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)]
