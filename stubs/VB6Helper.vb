' Stand-in for the VB6Helper library: Vb6Format formats a date as Visual Basic 6's Format did.
Namespace Global.VB6Helper

    Public Class VB6Helper
        ''' <summary>
        ''' Codes ignore case: h, n and s give the time and m the month, but m or mm right after an
        ''' hour gives minutes, so "HH:MM:SS" is hours, minutes and seconds. Other characters stand
        ''' as they are.
        ''' </summary>
        Public Shared Function Vb6Format(Value As Object, Format As String) As String
            Dim Result As New System.Text.StringBuilder
            Dim d As Date = CDate(Value)
            Dim LastCode As Char = " "c
            Dim i As Integer = 0
            Do While i < Format.Length
                Dim c As Char = Char.ToLowerInvariant(Format(i))
                Dim n As Integer = 1
                Do While i + n < Format.Length AndAlso Char.ToLowerInvariant(Format(i + n)) = c
                    n += 1
                Loop
                If c = "m"c AndAlso LastCode = "h"c Then c = "n"c
                Select Case c
                    Case "m"c : Result.Append(If(n > 1, d.Month.ToString("00"), d.Month.ToString()))
                    Case "h"c : Result.Append(If(n > 1, d.Hour.ToString("00"), d.Hour.ToString()))
                    Case "n"c : Result.Append(If(n > 1, d.Minute.ToString("00"), d.Minute.ToString()))
                    Case "s"c : Result.Append(If(n > 1, d.Second.ToString("00"), d.Second.ToString()))
                    Case Else : Result.Append(Format, i, n)
                End Select
                If "hns".IndexOf(c) >= 0 Then LastCode = c
                i += n
            Loop
            Return Result.ToString()
        End Function
    End Class

End Namespace
