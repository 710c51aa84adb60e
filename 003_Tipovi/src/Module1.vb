''' <summary>
''' The option objects in use, which their constructors register, and the text form of a font that
''' the saved options hold.
''' </summary>
Public Module Module1

    Public bOpcijeLokalno As OpcijeLokalno
    Public bOpcijeTvrtka As OpcijeTvrtka
    Public bOpcijeOperater As OpcijeOperater

    ''' <summary>
    ''' Name;size;style;unit;character set, with the size in invariant culture.
    ''' </summary>
    Public Function FontDajFontString(ByVal font As Font) As String
        Return font.Name & ";" & font.Size.ToString(Globalization.CultureInfo.InvariantCulture) & ";" & CInt(font.Style).ToString & ";" & CInt(font.Unit).ToString & ";" & font.GdiCharSet.ToString
    End Function

    ''' <summary>
    ''' Reads back what FontDajFontString wrote; Nothing when the text can't be read.
    ''' </summary>
    Public Function FontUcitajFont(ByVal tekst As String) As Font
        Try
            Dim dijelovi() As String = tekst.Split(";".ToCharArray)
            If dijelovi.Length <> 5 Then Return Nothing
            Return New Font(dijelovi(0), Single.Parse(dijelovi(1), Globalization.CultureInfo.InvariantCulture), CType(CInt(dijelovi(2)), FontStyle), CType(CInt(dijelovi(3)), GraphicsUnit), CByte(dijelovi(4)))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
