' Starts CurrentSessionFonts.exe under mono, as a user does, with a font table of its own (TMPDIR).
Public Class ProgramTests

    ''' <summary>
    ''' Each test gets its own random folder, and passing it as TMPDIR points the program's temp
    ''' path there, so every run keeps a separate font table.
    ''' </summary>
    Private ReadOnly TempFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Function Run(ParamArray args As String()) As String
        ' The program path is quoted so spaces in the base directory keep it one argument, while
        ' the arguments are joined unquoted with spaces.
        Dim Info As New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CurrentSessionFonts.exe") & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Info.EnvironmentVariables("TMPDIR") = TempFolder
        Using Started As Diagnostics.Process = Diagnostics.Process.Start(Info)
            ' ReadToEnd waits until the program closes its output, and the exit code is never
            ' checked, so tests judge only the printed text.
            Return Started.StandardOutput.ReadToEnd()
        End Using
    End Function

    Private Function Font(name As String, signature As String) As String
        Dim FontPath As String = Path.Combine(TempFolder, name)
        ' The signature becomes the first bytes, which is what the install check reads; "MZ"
        ' passes by prefix alone.
        File.WriteAllText(FontPath, signature & "data")
        Return FontPath
    End Function

    <Fact>
    Public Sub ShowsUsageWhenArgumentsDoNotFit()
        For Each Arguments As String In {"", "add", "list a.ttf"}
            Dim Output As String = Run(Arguments)
            Assert.Contains("Version 1.0.0.0", Output)
            Assert.Contains("CurrentSessionFonts.exe [add | remove] fontfilepath", Output)
        Next
    End Sub

    <Fact>
    Public Sub AddReportsEachFontAndGoesOnAfterAnError()
        Dim A As String = Font("a.ttf", ChrW(0) & ChrW(1) & ChrW(0) & ChrW(0)), B As String = Font("b.otf", "OTTO")
        Dim Missing As String = Path.Combine(TempFolder, "missing.ttf"), Text As String = Font("c.txt", "text")
        ' The test expects one result line for each comma-separated path, in order, even after the
        ' two failures.
        Dim Output As String = Run("add", String.Join(",", A, Missing, Text, B))
        Assert.Contains("Font successfully added (" & A & ")", Output)
        Assert.Contains("Error installing font: Font file not found: " & Missing, Output)
        Assert.Contains("Error installing font: Not a font file: " & Text, Output)
        Assert.Contains("Font successfully added (" & B & ")", Output)
    End Sub

    <Fact>
    Public Sub RemoveTakesOutWhatAnEarlierRunAdded()
        Dim A As String = Font("a.ttc", "ttcf")
        Run("add", A)
        Assert.Contains("Font successfully removed (" & A & ")", Run("remove", A))
        ' The first remove took out the only entry the add wrote, so this one finds none and
        ' reports an error.
        Assert.Contains("Error removing font: ", Run("remove", A))
    End Sub

    <Fact>
    Public Sub ActionMatchesInAnyCase()
        Dim A As String = Font("a.fon", "MZ")
        Assert.Contains("Font successfully added (" & A & ")", Run("ADD", A))
    End Sub

End Class
