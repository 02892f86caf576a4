' Stand-in for the Cjwdev.WindowsApi library, which no registry serves, and for the Windows font
' table of the current session that it changes: the table is a list of font paths in a file under
' the temp folder, one file for each user, so that it outlives one run of the program.
Public Class NativeOperatingSystem

    Private Shared ReadOnly TablePath As String = Path.Combine(Path.GetTempPath(), "CurrentSessionFonts." & Environment.UserName & ".txt")

    ''' <summary>
    ''' Adds the font to the table. Throws when the file is missing or its first bytes are no
    ''' TrueType, OpenType, collection or .FON signature.
    ''' </summary>
    Public Shared Sub InstallFontForCurrentSession(ByVal fontFilePath As String)
        If Not File.Exists(fontFilePath) Then Throw New FileNotFoundException("Font file not found: " & fontFilePath)
        Dim Header(3) As Byte
        Using Stream As FileStream = File.OpenRead(fontFilePath)
            Stream.Read(Header, 0, Header.Length)
        End Using
        Dim Signature As String = Encoding.ASCII.GetString(Header)
        If Signature <> ChrW(0) & ChrW(1) & ChrW(0) & ChrW(0) AndAlso Signature <> "true" AndAlso Signature <> "OTTO" AndAlso Signature <> "ttcf" AndAlso Not Signature.StartsWith("MZ") Then
            Throw New InvalidDataException("Not a font file: " & fontFilePath)
        End If
        File.AppendAllLines(TablePath, {fontFilePath})
    End Sub

    ''' <summary>
    ''' Takes one entry for the font out of the table. Throws when the font is not in it.
    ''' </summary>
    Public Shared Sub RemoveFontForCurrentSession(ByVal fontFilePath As String)
        Dim Table As New List(Of String)
        If File.Exists(TablePath) Then Table.AddRange(File.ReadAllLines(TablePath))
        If Not Table.Remove(fontFilePath) Then Throw New ArgumentException("Font is not loaded in the current session: " & fontFilePath)
        File.WriteAllLines(TablePath, Table)
    End Sub

End Class
