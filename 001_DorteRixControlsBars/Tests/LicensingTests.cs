/*
 * Tests the licence rules through the public licensing types, with no key the provider accepts.
 * Key and Date build keys in the fixed-width layout, KeyContext hands one key to
 * ButtonsAndBarsLicenseProvider, and each refused key must give a null licence. With no saved key,
 * ButtonBar, SideBar, CommandButton, CommandLink and a ButtonBar subclass throw a
 * LicenseException. TaskBar, SuperPanel and CollapsingGroupPanel finish construction and show the
 * refusal in a report that ExceptionReports closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using DorteRix.Common.Licensing;
using Xunit;

namespace DorteRix.Controls.Bars.Tests
{
   /// <summary>
   /// The licence rules: key layout, trial days, the provider's refusals and what each licensed
   /// control does when no key is there. No test key here is one the provider accepts.
   /// </summary>
   public class LicensingTests
   {
      #region Helpers

      /// <summary>
      /// A run-time context that hands out one saved key.
      /// </summary>
      private class KeyContext : LicenseContext
      {
         /// <summary>
         /// Returned for every type and assembly, so one context feeds a single key through the
         /// provider.
         /// </summary>
         private readonly string pKey;

         public KeyContext(string key)
         {
            pKey = key;
         }

         public override string GetSavedLicenseKey(Type type, Assembly resourceAssembly)
         {
            return pKey;
         }
      }

      /// <summary>
      /// Lays out a key as <see cref="DorteRixLicense"/> reads it.
      /// </summary>
      private static string Key(char kind, string productCode, string releaseDate, string identifier)
      {
         // Fixed widths give 24 characters: a kind letter, a 12-character product code, a
         // 6-character release date and a 5-character identifier, each padded with spaces.
         return kind + productCode.PadRight(12) + releaseDate.PadRight(6) + identifier.PadRight(5);
      }

      private static string Date(int daysFromToday)
      {
         // Matches the 6-character yyMMdd release-date field; the invariant culture keeps the
         // digits independent of the machine.
         return DateTime.Today.AddDays(daysFromToday).ToString("yyMMdd", CultureInfo.InvariantCulture);
      }

      #endregion

      #region Key layout and trial days

      [Fact]
      public void KeyShorterThanLayoutThrows()
      {
         // Each malformed key fails with its own exception type. The 18-character key stops before
         // the identifier field, and the empty key is indexed past its end.
         Assert.Throws<ArgumentOutOfRangeException>(() => new DorteRixLicense("RICBARS     070401"));
         Assert.Throws<IndexOutOfRangeException>(() => new DorteRixLicense(""));
         Assert.Throws<NullReferenceException>(() => new DorteRixLicense(null));
      }

      public static IEnumerable<object[]> TrialDates()
      {
         // Worked against the period: were it 30, a release today leaves 30, one 29 days ago
         // leaves 1 and one 30 days ago leaves 0.
         int period = LicenseCore.TrialPeriod;
         yield return new object[] { 0, period };
         yield return new object[] { -(period - 1), 1 };
         yield return new object[] { -period, 0 };
         // A release date in the future does not lengthen the trial.
         yield return new object[] { 365, period };
      }

      [Theory]
      [MemberData(nameof(TrialDates))]
      public void TrialDaysCountFromReleaseDate(int releaseDaysFromToday, int expected)
      {
         Assert.Equal(expected, LicenseCore.GetTrailDays("ICBARS", Date(releaseDaysFromToday)));
      }

      [Theory]
      [InlineData("ICBARS", "13xx01")]
      [InlineData("", "TODAY")]
      public void TrialDaysAreZeroForOldOrUnreadableInput(string productCode, string releaseDate)
      {
         // InlineData takes only constants, so the TODAY sentinel becomes today's date at run
         // time; an empty product code then gives 0 even for a fresh release.
         if (releaseDate == "TODAY")
            releaseDate = Date(0);
         Assert.Equal(0, LicenseCore.GetTrailDays(productCode, releaseDate));
      }

      #endregion

      #region Provider

      public static IEnumerable<object[]> RefusedKeys()
      {
         // no saved key
         yield return new object[] { null };
         // too short for the layout
         yield return new object[] { "RICBARS     070401" };
         // wrong product code
         yield return new object[] { Key('R', "OTHER", "070401", "A1") };
         // wrong release date
         yield return new object[] { Key('R', "ICBARS", "070402", "A1") };
         // trial of this release: its period is over
         yield return new object[] { Key('T', "ICBARS", "070401", "A1") };
         // trial with days left, but for another release
         yield return new object[] { Key('T', "ICBARS", Date(0), "A1") };
      }

      [Theory]
      [MemberData(nameof(RefusedKeys))]
      public void ProviderRefusesKeyNotMatchingTheProduct(string key)
      {
         ButtonsAndBarsLicenseProvider provider = new ButtonsAndBarsLicenseProvider();

         // With allowExceptions false a refusal comes back as null instead of a LicenseException,
         // and no instance is passed.
         Assert.Null(provider.GetLicense(new KeyContext(key), typeof(ButtonBar), null, false));
      }

      [Fact]
      public void ProviderRefusesTypeWithoutProductInformation()
      {
         // The abstract bases and subclasses carry no product information.
         ButtonsAndBarsLicenseProvider provider = new ButtonsAndBarsLicenseProvider();
         // Blank product code and date are tried as both a release and a trial key; neither
         // licenses the base types.
         Assert.Null(provider.GetLicense(new KeyContext(Key('R', "", "", "A1")), typeof(Bar), null, false));
         Assert.Null(provider.GetLicense(new KeyContext(Key('T', "", Date(0), "A1")), typeof(CommandItem), null, false));
      }

      #endregion

      #region Licensed controls without a key

      [Theory]
      [InlineData(typeof(ButtonBar))]
      [InlineData(typeof(SideBar))]
      [InlineData(typeof(CommandButton))]
      [InlineData(typeof(CommandLink))]
      public void ControlConstructionThrowsLicenseException(Type type)
      {
         // Activator constructs through reflection, which wraps the constructor's LicenseException
         // in a TargetInvocationException; the inner exception names the control type itself.
         TargetInvocationException exception = Assert.Throws<TargetInvocationException>(() => Activator.CreateInstance(type));
         LicenseException licenseException = Assert.IsType<LicenseException>(exception.InnerException);
         Assert.Equal(type, licenseException.LicensedType);
      }

      /// <summary>
      /// A subclass carries no licence provider of its own; it is checked as the licensed control.
      /// </summary>
      private class SubclassedButtonBar : ButtonBar
      {
      }

      [Fact]
      public void SubclassConstructionThrowsLicenseExceptionOfTheLicensedControl()
      {
         // Called directly, the exception arrives unwrapped, and LicensedType names ButtonBar, not
         // the subclass.
         LicenseException exception = Assert.Throws<LicenseException>(() => new SubclassedButtonBar());
         Assert.Equal(typeof(ButtonBar), exception.LicensedType);
      }

      [Fact]
      public void TaskBarReportsLicenseExceptionAndHasNoLicence()
      {
         // Unlike the throwing controls, construction finishes: the LicenseException shows as
         // exactly one report and License stays null.
         TaskBar taskBar = null;
         List<string> reports = ExceptionReports.CloseDuring(() => taskBar = new TaskBar());

         Assert.NotNull(taskBar);
         Assert.Null(taskBar.License);
         Assert.Single(reports);
         Assert.Contains(typeof(LicenseException).FullName, reports[0]);
         // Disposal also runs under CloseDuring, so a report opened while disposing is closed
         // rather than left waiting.
         ExceptionReports.CloseDuring(() => taskBar.Dispose());
      }

      [Fact]
      public void SuperPanelReportsLicenseExceptionAndHasNoLicence()
      {
         SuperPanel superPanel = null;
         List<string> reports = ExceptionReports.CloseDuring(() => superPanel = new SuperPanel());

         Assert.NotNull(superPanel);
         Assert.Null(superPanel.License);
         Assert.Single(reports);
         Assert.Contains(typeof(LicenseException).FullName, reports[0]);
         ExceptionReports.CloseDuring(() => superPanel.Dispose());
      }

      [Fact]
      public void CollapsingGroupPanelReportsLicenseExceptionAndHasNoLicence()
      {
         CollapsingGroupPanel panel = null;
         List<string> reports = ExceptionReports.CloseDuring(() => panel = new CollapsingGroupPanel());

         Assert.NotNull(panel);
         Assert.Null(panel.License);
         Assert.Single(reports);
         Assert.Contains(typeof(LicenseException).FullName, reports[0]);
         ExceptionReports.CloseDuring(() => panel.Dispose());
      }

      #endregion
   }
}
