Imports Forms = System.Windows.Forms

''' <summary>The Feiertage module: holidays of a year by land, and the moon phases.</summary>
<Collection("WeekPlanner")>
Public Class FeiertageTests
    <Fact>
    Public Sub EasterByGaussIncludingItsExceptions()
        ' The years 1981, 1954 and 2049 are where Gauss's two exceptions apply, pulling Easter
        ' back a week to April 19 or April 18.
        Assert.Equal(#3/31/2024#, Ostern(2024))
        Assert.Equal(#4/5/2026#, Ostern(2026))
        Assert.Equal(#4/19/1981#, Ostern(1981))
        Assert.Equal(#4/18/1954#, Ostern(1954))
        Assert.Equal(#4/18/2049#, Ostern(2049))
    End Sub

    <Fact>
    Public Sub RuleFormsOfFDatum()
        Dim easter = #4/5/2026#
        Assert.Equal(easter, fDatum(easter, 2026, "OSTERN"))
        ' Offsets count days from Easter: April 5 + 39 gives May 14, and April 5 − 2 gives April
        ' 3.
        Assert.Equal(#5/14/2026#, fDatum(easter, 2026, "OSTERN+39"))
        Assert.Equal(#4/3/2026#, fDatum(easter, 2026, "OSTERN-02"))
        ' April 5 − 42 is Sunday, February 22; the trailing -MO then steps back to the Monday
        ' before it, February 16.
        Assert.Equal(#2/16/2026#, fDatum(easter, 2026, "OSTERN-42-MO"))
        Assert.Equal(#12/24/2026#, fDatum(easter, 2026, "12/24"))
        ' May 1 + 7 is Friday, May 8; +SO moves forward to the next Sunday, May 10.
        Assert.Equal(#5/10/2026#, fDatum(easter, 2026, "05/01+07+SO"))
        ' November 1 + 21 is Sunday, November 22; &MI lands on the Wednesday before it, November
        ' 18.
        Assert.Equal(#11/18/2026#, fDatum(easter, 2026, "11/01+21&MI"))
        ' December 24 − 21 is Thursday, December 3, and -SO goes back to Sunday, November 29. With
        ' -00, Thursday, December 24 goes back to Sunday, December 20.
        Assert.Equal(#11/29/2026#, fDatum(easter, 2026, "12/24-21-SO"))
        Assert.Equal(#12/20/2026#, fDatum(easter, 2026, "12/24-00-SO"))
    End Sub

    Private Function Holidays(land As Integer) As Forms.ListView
        ' land is module state, so each call changes what every later call reads, including calls
        ' from other tests in the collection.
        Feiertage.land = land
        Dim list As New Forms.ListView
        feiertageX(list)
        Return list
    End Function

    Private Function DateOf(list As Forms.ListView, name As String) As Date
        ' Subitem 1 holds the date text and subitem 2 the name. Single also fails when a name
        ' appears twice, so the lookup checks that it is unique.
        Return CDate(list.Items.Cast(Of Forms.ListViewItem).Single(Function(i) i.SubItems(2).Text = name).SubItems(1).Text)
    End Function

    <Fact>
    Public Sub HolidaysOfAYearComeInDateOrderForEveryLand()
        Jahr = 2026
        For land = 0 To 5
            Dim list = Holidays(land)
            Dim dates = list.Items.Cast(Of Forms.ListViewItem).Select(Function(i) CDate(i.SubItems(1).Text)).ToList()
            Assert.True(dates.Count > 10, "land " & land)
            ' Order is checked by comparing the dates with their own sorted copy.
            Assert.Equal(dates.OrderBy(Function(d) d), dates)
            Assert.All(dates, Sub(d) Assert.Equal(2026, d.Year))
        Next
        Dim german = Holidays(0)
        Dim names = german.Items.Cast(Of Forms.ListViewItem).Select(Function(i) i.SubItems(2).Text).ToList()
        Assert.Equal("Neujahr", names.First())
        Assert.Equal("Silvester", names.Last())
        Assert.Equal(#4/5/2026#, DateOf(german, "Ostersonntag"))
        Assert.Equal(#4/30/2026#, DateOf(german, "Walpurgisnacht"))
        Dim french = Holidays(4)
        Assert.Equal(#5/31/2026#, DateOf(french, "Fête des Mères  (Mothers' day)"))
        Assert.Equal(#5/14/2026#, DateOf(french, "Ascension   (Ascension Day)"))
        Assert.Equal(#1/6/2026#, DateOf(Holidays(5), "DIA DE REYES (CHILDRENS DAY)"))
        Jahr = 2022
        ' In 2022 the first Monday of November is the 7th, so Election Day, the Tuesday after it,
        ' falls on the 8th.
        Assert.Equal(#11/8/2022#, DateOf(Holidays(3), "Election Day"))
        Jahr = 2026
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE, column 0 should hold the German weekday short name: January 1, 2026 is a
        ' Thursday, which gives "Do". The Finally restores the thread culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal("Do", Holidays(0).Items(0).Text)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub MoonPhasesOfAYearRunInQuarters()
        Jahr = 2026
        ' Sprache 1 selects the English phase names that the cycle below compares against.
        Sprache = 1
        ' The French table, built before, has fewer rows than the year has phases.
        Holidays(4)
        Dim list As New Forms.ListView
        mondphase(list)
        Dim phases = list.Items.Cast(Of Forms.ListViewItem).Select(Function(i) i.SubItems(2).Text).ToList()
        ' A year holds about 12.4 lunar months, so four phases each give between 48 and 50 rows.
        Assert.InRange(phases.Count, 48, 50)
        Dim cycle = {"Full moon", "Last Quarter", "New moon", "First Quarter"}
        ' The cycle starts at whatever phase falls first in the year; after that, row i must be
        ' phase (start + i) Mod 4.
        Dim start = Array.IndexOf(cycle, phases(0))
        For i = 0 To phases.Count - 1
            Assert.Equal(cycle((start + i) Mod 4), phases(i))
        Next
        Assert.Single(list.Items.Cast(Of Forms.ListViewItem).Where(Function(i) i.ImageIndex = 4))
    End Sub
End Class
