Imports System.IO

''' <summary>
''' Writes a text file as a Win32 resource file (.res) holding one resource, name ID 101: the form in
''' which ASP.NET's ReadStringResource finds the literal markup of a compiled page.
''' Usage: ResBuild input.txt output.res
''' </summary>
Module ResBuild

    Sub Main(ByVal args As String())
        Dim data As Byte() = File.ReadAllBytes(args(0))
        Using writer As New BinaryWriter(File.Create(args(1)))
            ' A .res file starts with an empty entry.
            WriteEntry(writer, 0, 0, New Byte() {})
            WriteEntry(writer, &HEBB, 101, data)
        End Using
    End Sub

    ''' <summary>One entry: a 32-byte header with type and name as ordinals, then the data, padded to four bytes.</summary>
    Private Sub WriteEntry(ByVal writer As BinaryWriter, ByVal type As UShort, ByVal name As UShort, ByVal data As Byte())
        writer.Write(data.Length)
        writer.Write(32)
        writer.Write(&HFFFFUS)
        writer.Write(type)
        writer.Write(&HFFFFUS)
        writer.Write(name)
        writer.Write(0)     ' data version
        writer.Write(0US)   ' memory flags
        writer.Write(0US)   ' language
        writer.Write(0)     ' version
        writer.Write(0)     ' characteristics
        writer.Write(data)
        writer.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
    End Sub

End Module
