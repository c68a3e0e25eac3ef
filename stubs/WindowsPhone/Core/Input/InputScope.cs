// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: InputScope (the on-screen keyboard's kind; nothing uses it).
using System.Collections;
using System.Collections.Generic;

namespace System.Windows.Input
{
    public partial class InputScope : DependencyObject
    {
        readonly List<object> _names = new List<object>();
        public IList Names { get { return _names; } }
    }

    public partial class InputScopeName : DependencyObject
    {
        public InputScopeName() { }
        public InputScopeName(InputScopeNameValue nameValue) { NameValue = nameValue; }
        public InputScopeNameValue NameValue { get; set; }
    }

    public enum InputScopeNameValue
    {
        Default = 0, Url = 1, FullFilePath = 2, FileName = 3, EmailUserName = 4, EmailSmtpAddress = 5, LogOnName = 6,
        PersonalFullName = 7, PersonalNamePrefix = 8, PersonalGivenName = 9, PersonalMiddleName = 10, PersonalSurname = 11,
        PersonalNameSuffix = 12, PostalAddress = 13, PostalCode = 14, AddressStreet = 15, AddressStateOrProvince = 16,
        AddressCity = 17, AddressCountryName = 18, AddressCountryShortName = 19, CurrencyAmountAndSymbol = 20,
        CurrencyAmount = 21, Date = 22, DateMonth = 23, DateDay = 24, DateYear = 25, DateMonthName = 26, DateDayName = 27,
        Digits = 28, Number = 29, OneChar = 30, Password = 31, TelephoneNumber = 32, TelephoneCountryCode = 33,
        TelephoneAreaCode = 34, TelephoneLocalNumber = 35, Time = 36, TimeHour = 37, TimeMinorSec = 38, NumberFullWidth = 39,
        AlphanumericHalfWidth = 40, AlphanumericFullWidth = 41, CurrencyChinese = 42, Bopomofo = 43, Hiragana = 44,
        KatakanaHalfWidth = 45, KatakanaFullWidth = 46, Hanja = 47, Yomi = 50, Text = 53, Chat = 54, Search = 55,
        NameOrPhoneNumber = 56, EmailNameOrAddress = 57, Private = 58, Maps = 59, NumericPassword = 60
    }
}
