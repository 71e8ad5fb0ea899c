''' <summary>
''' Converts a Gregorian Date to Persian calendar parts with PersianCalendar, either as a
''' zero-padded yyyy/mm/dd string or as the year followed by the month.
''' </summary>
Module Shamsi

    Function ToShamsi(ByVal TarikhMiladi As Date) As String
        Dim Pc As New System.Globalization.PersianCalendar()
        Dim Sal = CStr(Pc.GetYear(TarikhMiladi))
        Dim Mah = CStr(Pc.GetMonth(TarikhMiladi))
        If Val(Mah) < 10 Then
            Mah = "0" & Val(Mah)
        End If
        Dim Rooz = CStr(Pc.GetDayOfMonth(TarikhMiladi))
        If Val(Rooz) < 10 Then
            Rooz = "0" & Val(Rooz)
        End If
        Return String.Format("{0}/{1}/{2}", Sal, Mah, Rooz)
    End Function

    Function current_year_month(ByVal Tarikh_Miladi As Date) As String
        Dim Pc As New System.Globalization.PersianCalendar()
        Dim Year = Pc.GetYear(Tarikh_Miladi)
        Dim Month = Pc.GetMonth(Tarikh_Miladi)
        ' The month is not padded, so year 1402 with month 3 gives "14023" and with month 11 gives
        ' "140211".
        Return Year & Month

    End Function

End Module
