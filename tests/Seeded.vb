''' <summary>
''' A fresh Pocket Outlook store for each test (the stand-in reads POCKETOUTLOOK_STORE), seeded
''' through the stand-in's own calls, and the standard output of the stand-in's Display.
''' </summary>
Module Seeded
    Public Function FreshStore() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "weekplanner-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim store = Path.Combine(folder, "store.xml")
        Environment.SetEnvironmentVariable("POCKETOUTLOOK_STORE", store)
        Return store
    End Function

    Public Function Seed(subject As String, start As Date, ende As Date) As Integer
        Dim o As New OutlookApplication
        Dim a = o.CreateAppointment()
        a.Subject = subject
        a.Start = start
        a.End = ende
        a.Save()
        Return a.Oid
    End Function

    ''' <summary>A recurring series: the stand-in's store takes it as the device's database would.</summary>
    Public Sub SeedSeries(subject As String, start As Date, type As RecurrenceType)
        Dim oid = Seed(subject, start, start.AddHours(1))
        Dim store = Environment.GetEnvironmentVariable("POCKETOUTLOOK_STORE")
        Dim doc = Xml.Linq.XDocument.Load(store)
        doc.Root.Elements("item").Single(Function(e) CInt(e.Attribute("Oid")) = oid).SetAttributeValue("RecurrenceType", CInt(type))
        doc.Save(store)
    End Sub

    Public Function Appointments() As List(Of Appointment)
        Dim all As New List(Of Appointment)
        For Each a As Appointment In New OutlookApplication().Calendar.Items
            all.Add(a)
        Next
        Return all
    End Function

    Public Function Output(action As Action) As String
        Dim before = Console.Out
        Dim captured As New StringWriter
        Console.SetOut(captured)
        Try
            action()
        Finally
            Console.SetOut(before)
        End Try
        Return captured.ToString()
    End Function
End Module
