Imports System.IO

''' <summary>
''' Packs the page's text (a plain file) as a Win32 resource file: the string resource, name
''' 101, that TemplateControl.ReadStringResource reads by byte offset.
''' Usage: WriteStringResource source-text target-res
''' </summary>
Module Program
    Sub Main(args As String())
        Dim data As Byte() = File.ReadAllBytes(args(0))
        Using w As New BinaryWriter(File.Create(args(1)))
            ' The empty entry that opens every .res file.
            w.Write(0) : w.Write(32) : w.Write(&HFFFF) : w.Write(&HFFFF) : w.Write(New Byte(15) {})
            ' DataSize, HeaderSize, type 0xFFFF + 10, name 0xFFFF + 101, DataVersion,
            ' MemoryFlags, LanguageId, Version, Characteristics; then the data padded to 4 bytes.
            w.Write(data.Length) : w.Write(32) : w.Write(&HAFFFF) : w.Write(&H65FFFF)
            w.Write(0) : w.Write(CShort(&H30)) : w.Write(CShort(0)) : w.Write(0) : w.Write(0)
            w.Write(data)
            w.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub
End Module
