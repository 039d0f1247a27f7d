' Starts the built program as its users do and reads what it prints; the stand-in Office runs the macros.
Public Class ProgramTests
    Private Shared ReadOnly Program As String = IO.Path.Combine(AppContext.BaseDirectory, "../../../../src/bin/Debug/net48/MACROEXECUTE.exe")

    ' Runs KEY Hello with the given variable and value pairs and returns what it printed. With CloseBox it
    ' closes the message box, which must show; a program still running after 20 seconds is stopped.
    Private Shared Function Run(Key As String, CloseBox As Boolean, ParamArray Variables As String()) As String
        Dim Info As New ProcessStartInfo("mono") With {.RedirectStandardOutput = True}
        For Each Argument In {Program, Key, "Hello"} : Info.ArgumentList.Add(Argument) : Next
        For i = 0 To Variables.Length - 1 Step 2 : Info.Environment(Variables(i)) = Variables(i + 1) : Next
        Using Started = Process.Start(Info)
            If CloseBox Then
                Using Box = Process.Start("timeout", "20 xdotool search --sync --name ""MACRO EXECUTE | GARTEVO"" windowfocus key Return")
                    Box.WaitForExit()
                    Assert.Equal(0, Box.ExitCode)
                End Using
            End If
            If Not Started.WaitForExit(20000) Then Started.Kill()
            Return Started.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    <Theory>
    <InlineData("WORD", "Word")>
    <InlineData("EXCEL", "Excel")>
    <InlineData("ACCESS", "Access")>
    <InlineData("POWERPOINT", "PowerPoint")>
    <InlineData("MSPROJECT", "MSProject")>
    <InlineData("VISIO", "Word")>
    Public Sub RunsTheMacroInTheOpenFile(Key As String, Application As String)
        Assert.Equal(Application & " ran '/tmp/My Report'!Hello", Run(Key, False, Application & "_Application", "/tmp/My Report"))
    End Sub

    <Fact>
    Public Sub ExcelPersonalRunsTheMacroInThePersonalWorkbook()
        Assert.Equal("Excel ran '/tmp/config\Microsoft\Excel\XLSTART\PERSONAL.XLSB'!Hello",
                     Run("EXCEL_PERSONAL", False, "Excel_Application", "/tmp/Book.xlsm", "XDG_CONFIG_HOME", "/tmp/config"))
    End Sub

    <Fact>
    Public Sub OutlookRunsTheMacroThroughAButton()
        Assert.Equal("Outlook ran Hello", Run("OUTLOOK", False, "Outlook_Application", "open"))
    End Sub

    ' Excel not running, and Outlook with no main window.
    <Theory>
    <InlineData("EXCEL")>
    <InlineData("OUTLOOK")>
    Public Sub ShowsTheBoxAndRunsNoMacro(Key As String)
        Assert.Equal("", Run(Key, True))
    End Sub
End Class
