' Reads a verb and a comma-separated list of font paths from the command line, then passes each
' path in turn to the NativeOperatingSystem add or remove call. Each path runs in its own Try
' block, so a failing file prints an error and the loop moves on to the next one. Too few
' arguments or an unknown verb prints the usage text instead. Any other exception is caught by the
' outer handler and reported as unexpected.
Imports Cjwdev.WindowsApi

Module MainModule

    Public Sub Main()

        Console.WriteLine(vbCrLf & "CurrentSessionFonts.exe" & vbCrLf & _
                          "Version " & My.Application.Info.Version.ToString & vbCrLf & _
                          "Developed by Sam Taylor (staylor@tools.example)" & vbCrLf)

        Try

            ' Both the verb and the path list are required, and any arguments after the second are
            ' ignored.
            If My.Application.CommandLineArgs.Count < 2 Then
                ShowUsage()
                Return
            End If

            ' The split does no trimming, so "a.ttf, b.ttf" passes " b.ttf" with a leading space,
            ' and a path that itself contains a comma cannot be given.
            Dim FontFiles As String() = My.Application.CommandLineArgs(1).Split(",")

            ' The True argument makes the compare case-insensitive, so "ADD" and "Add" both match.
            If String.Compare(My.Application.CommandLineArgs(0), "add", True) = 0 Then
                ' Install the fonts

                For Each fn As String In FontFiles

                    ' A failure here is reported for this path only, and the remaining paths are
                    ' still processed.
                    Try

                        NativeOperatingSystem.InstallFontForCurrentSession(fn)
                        Console.WriteLine("Font successfully added (" & fn & ")")

                    Catch ex As Exception

                        Console.WriteLine("Error installing font: " & ex.Message)

                    End Try

                Next

            ElseIf String.Compare(My.Application.CommandLineArgs(0), "remove", True) = 0 Then
                ' Remove the fonts

                For Each fn As String In FontFiles

                    Try

                        NativeOperatingSystem.RemoveFontForCurrentSession(fn)
                        Console.WriteLine("Font successfully removed (" & fn & ")")

                    Catch ex As Exception

                        Console.WriteLine("Error removing font: " & ex.Message)

                    End Try

                Next

            Else
                ' The verb was neither add nor remove.
                ShowUsage()
            End If

        Catch ex As Exception

            ' This handler catches only failures outside the per-file handlers, such as reading
            ' the arguments.
            Console.WriteLine("Unexpected error: " & ex.Message)
            Return

        End Try

    End Sub

    Private Sub ShowUsage()

        Console.WriteLine("Adds or removes fonts from the system font table for the current session only - changes will be lost when the user logs off and back on (unless the fonts are added to C:\Windows\Fonts and the relevant registry keys are updated)" & vbCrLf & vbCrLf & _
                          "CurrentSessionFonts.exe [add | remove] fontfilepath" & vbCrLf & vbCrLf & _
                          "  add" & vbTab & vbTab & "Installs the specified fonts" & vbCrLf & _
                          "  remove" & vbTab & "Removes the specified fonts" & vbCrLf & _
                          "  fontfilepath" & vbTab & "The full path to the font files to be installed. Separate" & vbCrLf & vbTab & vbTab & "multiple files with a comma" & vbCrLf & vbCrLf & _
                          "EXAMPLES:" & vbCrLf & _
                          "CurrentSessionFonts.exe remove C:\MyFont.TTF" & vbCrLf & _
                          "Removes the font C:\MyFont.TTF" & vbCrLf & vbCrLf & _
                          "CurrentSessionFonts.exe add C:\Windows\Fonts\SomeFont.FON,C:\OtherFont.TTF" & vbCrLf & _
                          "Installs the two specified fonts" & vbCrLf)

    End Sub

End Module
