Imports InTheHand.PocketOutlook

Module pOutlook

    Public counterA, counterB
    Public geb, jah As Boolean
    Public L1 As New ListView
    Public erledigt = "√ "
    Public bodyx = "Ξ"
    Public klingel = "●"
    Public wieder = "≈"
    ''' <summary>
    ''' Bounds are inclusive, so this holds 9 x 54 x 101 = 49,086 slots.
    ''' </summary>
    Public cachex(,,) As Object = New Object(8, 53, 100) {}
    Public cachec(,) As Object = New Object(8, 53) {}
    Public dateN As Date
    Public dateM As Date
    Public sp As Object

    ''' <summary>
    ''' was 1 makes an appointment, 2 a task and 3 a contact; any other value creates nothing.
    ''' Contacts ignore both dates.
    ''' </summary>
    Public Sub setNeu(ByVal was, ByVal datum1, ByVal datum2)
        ' Errors never stop this sub; a failing step is skipped and the next one runs, so
        ' Dispose is still reached.
        On Error Resume Next
        Dim newTxt As String
        ' Sprache 0 gives German text; any other value gives English.
        If Sprache = 0 Then
            newTxt = ("Neu...")
        Else
            newTxt = ("New...")
        End If
        Select Case was
            Case 1
                Dim o As New OutlookApplication
                Dim appt As Appointment = o.CreateAppointment
                appt.Subject = newTxt
                appt.Start = datum1
                appt.End = datum2
                appt.Save()
                appt.Display()
                appt.Dispose()
                appt = Nothing
                o.Dispose()
                o = Nothing

            Case 2
                Dim o As New OutlookApplication
                Dim T As Task = o.CreateTask
                T.Subject = newTxt
                T.StartDate = datum1
                T.DueDate = datum2
                T.Save()
                T.Display()
                T.Dispose()
                T = Nothing
                o.Dispose()
                o = Nothing

            Case 3
                Dim o As New OutlookApplication
                Dim contact As Contact = o.CreateContact
                contact.FileAs = newTxt
                contact.FirstName = newTxt
                contact.Save()
                contact.Display()
                contact.Dispose()
                contact = Nothing
                o.Dispose()
                o = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Sets montag and sonntag, as short-date strings, to the first and last day of the week of
    ''' datex (Sunday to Saturday when first is set). The week view and the day view share it.
    ''' </summary>
    Public Sub wochenGrenzen()
        ' Example: a Wednesday has Weekday 4, so zc = 4 reaches Sunday and -6 reaches Monday. When
        ' first is False a Sunday (1) uses zc = 0, so it is the last day of its own week.
        Dim zc As Object = 8 - Weekday(datex, FirstDayOfWeek.Sunday)
        If first = False And Weekday(datex, FirstDayOfWeek.Sunday) = 1 Then
            zc = 0
        End If
        ' When first is True the window moves one day earlier: it ends on the Saturday after datex
        ' and starts on the Sunday before it, so a Sunday is the first day of its own week.
        If first = False Then
            sonntag = DateAdd(DateInterval.Day, zc, datex)
            montag = DateAdd(DateInterval.Day, -6, sonntag)
        Else
            sonntag = DateAdd(DateInterval.Day, zc - 1, datex)
            montag = DateAdd(DateInterval.Day, -6, sonntag)
        End If
        montag = FormatDateTime(montag, DateFormat.ShortDate)
        sonntag = FormatDateTime(sonntag, DateFormat.ShortDate)
    End Sub

    Public Sub poLogOut()
        On Error Resume Next
    End Sub
End Module
