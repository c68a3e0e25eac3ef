// Stand-in for the phone's theme resources (dark theme, blue accent): the last place StaticResource and the
// application's resource lookups search.
using System.Windows.Markup;

namespace System.Windows
{
    internal static class PhoneTheme
    {
        /// <summary>
        /// Only some of the phone's theme keys are defined here, so a key the phone provides but
        /// this list lacks, such as PhoneFontSizeMedium, makes a StaticResource lookup throw
        /// instead of resolving.
        /// </summary>
        const string Xaml = @"<ResourceDictionary xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation'
    xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' xmlns:sys='clr-namespace:System;assembly=mscorlib'>
  <Color x:Key='PhoneAccentColor'>#FF1BA1E2</Color>
  <Color x:Key='PhoneForegroundColor'>#FFFFFFFF</Color>
  <Color x:Key='PhoneBackgroundColor'>#FF000000</Color>
  <Color x:Key='PhoneSubtleColor'>#99FFFFFF</Color>
  <Visibility x:Key='PhoneDarkThemeVisibility'>Visible</Visibility>
  <SolidColorBrush x:Key='PhoneAccentBrush' Color='{StaticResource PhoneAccentColor}'/>
  <SolidColorBrush x:Key='PhoneForegroundBrush' Color='{StaticResource PhoneForegroundColor}'/>
  <SolidColorBrush x:Key='PhoneBackgroundBrush' Color='{StaticResource PhoneBackgroundColor}'/>
  <SolidColorBrush x:Key='PhoneSubtleBrush' Color='{StaticResource PhoneSubtleColor}'/>
  <FontFamily x:Key='PhoneFontFamilyNormal'>Segoe WP</FontFamily>
  <FontFamily x:Key='PhoneFontFamilySemiLight'>Segoe WP SemiLight</FontFamily>
  <FontFamily x:Key='PhoneFontFamilySemiBold'>Segoe WP Semibold</FontFamily>
  <sys:Double x:Key='PhoneFontSizeNormal'>20</sys:Double>
  <sys:Double x:Key='PhoneFontSizeLarge'>32</sys:Double>
  <sys:Double x:Key='PhoneFontSizeExtraExtraLarge'>72</sys:Double>
  <Thickness x:Key='PhoneHorizontalMargin'>12,0</Thickness>
  <Style x:Key='PhoneTextBlockBase' TargetType='TextBlock'>
    <Setter Property='FontFamily' Value='{StaticResource PhoneFontFamilyNormal}'/>
    <Setter Property='FontSize' Value='{StaticResource PhoneFontSizeNormal}'/>
    <Setter Property='Foreground' Value='{StaticResource PhoneForegroundBrush}'/>
    <Setter Property='Margin' Value='{StaticResource PhoneHorizontalMargin}'/>
  </Style>
  <Style x:Key='PhoneTextNormalStyle' TargetType='TextBlock' BasedOn='{StaticResource PhoneTextBlockBase}'/>
  <Style x:Key='PhoneTextAccentStyle' TargetType='TextBlock' BasedOn='{StaticResource PhoneTextBlockBase}'>
    <Setter Property='FontFamily' Value='{StaticResource PhoneFontFamilySemiBold}'/>
    <Setter Property='Foreground' Value='{StaticResource PhoneAccentBrush}'/>
  </Style>
  <Style x:Key='PhoneTextSubtleStyle' TargetType='TextBlock' BasedOn='{StaticResource PhoneTextBlockBase}'>
    <Setter Property='Foreground' Value='{StaticResource PhoneSubtleBrush}'/>
  </Style>
  <Style x:Key='PhoneTextTitle1Style' TargetType='TextBlock' BasedOn='{StaticResource PhoneTextBlockBase}'>
    <Setter Property='FontFamily' Value='{StaticResource PhoneFontFamilySemiLight}'/>
    <Setter Property='FontSize' Value='{StaticResource PhoneFontSizeExtraExtraLarge}'/>
  </Style>
  <Style x:Key='PhoneTextTitle2Style' TargetType='TextBlock' BasedOn='{StaticResource PhoneTextBlockBase}'>
    <Setter Property='FontFamily' Value='{StaticResource PhoneFontFamilySemiLight}'/>
    <Setter Property='FontSize' Value='{StaticResource PhoneFontSizeLarge}'/>
  </Style>
</ResourceDictionary>";

        static ResourceDictionary _resources;

        /// <summary>The theme's brushes, colours, fonts, sizes, margins and text styles.</summary>
        internal static ResourceDictionary Resources
        {
            get { return _resources ?? (_resources = (ResourceDictionary)XamlLoader.Load(Xaml, null, null, "PhoneTheme")); }
        }
    }
}
