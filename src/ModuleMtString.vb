Imports System.Globalization

''' <summary>
''' Text helpers shared by the Movable Type export classes.
''' </summary>
Public Module ModuleMtString

    ''' <summary>
    ''' Parses the trimmed value exactly in fromFormat and writes it in toFormat, both with the
    ''' invariant culture. For example, "2014-03-05 12:34:56" in "yyyy-MM-dd HH:mm:ss" gives
    ''' "03/05/2014 12:34:56" in "MM/dd/yyyy HH:mm:ss".
    ''' </summary>
    Public Function GetMtDateString(ByVal value As String, ByVal fromFormat As String, ByVal toFormat As String) As String
        Dim d As Date = Date.ParseExact(value.Trim(), fromFormat, CultureInfo.InvariantCulture)
        Return d.ToString(toFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Removes every CR and LF from the text and trims it.
    ''' </summary>
    Public Function TrimCRLF(ByVal text As String) As String
        Return text.Replace(vbCr, "").Replace(vbLf, "").Trim()
    End Function

End Module
