' Runs a named VBA macro in an Office application that is already open, picked by the first
' command-line argument, with the macro name as the second. For most applications it attaches to
' the running instance and takes the full path of the active document, workbook, project or
' presentation. It then calls Run with a qualifier built from the quoted path, "!" and the macro
' name. Outlook instead reaches the macro through a temporary command bar button. Failures in the
' Try block end in a critical message box naming the macro and the application.
Imports Microsoft.Office.Core

Module Module1

    Sub Main()

        Dim Executable_file As String

        ' GetCommandLineArgs puts the executable path at index 0, so index 1 holds the application
        ' keyword and index 2 the macro name.
        Dim Arguments As String() = Environment.GetCommandLineArgs

        Try


            ' The match is case-sensitive, so "word" falls through to Case Else, which acts the
            ' same as WORD.
            Select Case Arguments(1)
                Case "WORD"
                    ' GetActiveObject attaches to an instance that is already running and throws
                    ' when there is none. TryCast yields Nothing on a type mismatch, so the next
                    ' line then throws and lands in the Catch.
                    Dim wordApp As Microsoft.Office.Interop.Word.Application = TryCast(Runtime.InteropServices.Marshal.GetActiveObject("Word.Application"), Microsoft.Office.Interop.Word.Application)
                    Executable_file = wordApp.ActiveDocument.FullName
                    ' For a document C:\A\B.docm and a macro M, this gives 'C:\A\B.docm'!M. The
                    ' quotes keep paths that contain spaces intact.
                    Dim myMacro As String = "'" & Executable_file & "'" & "!" & Arguments(2)
                    wordApp.Run(myMacro)

                Case "EXCEL"
                    Dim xlApp As Microsoft.Office.Interop.Excel.Application = TryCast(Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
                    Executable_file = xlApp.ActiveWorkbook.FullName
                    xlApp.Run("'" & Executable_file & "'" & "!" & Arguments(2))

                Case "EXCEL_PERSONAL"
                    Dim xlApp As Microsoft.Office.Interop.Excel.Application = TryCast(Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
                    ' The personal workbook is addressed by its startup-folder path under the
                    ' roaming application data folder, not by the active workbook. Its macros
                    ' therefore run whichever workbook has focus.
                    Executable_file = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Microsoft\Excel\XLSTART\" + "PERSONAL.XLSB"
                    xlApp.Run("'" & Executable_file & "'" & "!" & Arguments(2))


                Case "ACCESS"

                    Dim AccessApp As Microsoft.Office.Interop.Access.Application = TryCast(Runtime.InteropServices.Marshal.GetActiveObject("Access.Application"), Microsoft.Office.Interop.Access.Application)
                    Executable_file = AccessApp.CurrentProject.FullName
                    Dim myMacro As String = "'" & Executable_file & "'" & "!" & Arguments(2)
                    AccessApp.Run(myMacro)

                Case "POWERPOINT"

                    Dim PowerPointApp As Microsoft.Office.Interop.PowerPoint.Application = TryCast(Runtime.InteropServices.Marshal.GetActiveObject("PowerPoint.Application"), Microsoft.Office.Interop.PowerPoint.Application)
                    Executable_file = PowerPointApp.ActivePresentation.FullName
                    Dim myMacro As String = "'" & Executable_file & "'" & "!" & Arguments(2)
                    PowerPointApp.Run(myMacro)

                Case "MSPROJECT"

                    Dim ProjectApp As Microsoft.Office.Interop.MSProject.Application = TryCast(Runtime.InteropServices.Marshal.GetActiveObject("MSProject.Application"), Microsoft.Office.Interop.MSProject.Application)
                    Executable_file = ProjectApp.ActiveProject.FullName
                    ProjectApp.Run("'" & Executable_file & "'" & "!" & Arguments(2))

                Case "OUTLOOK"

                    ' Outlook has no Run call here. The macro is reached through a command bar
                    ' button whose OnAction names it.
                    Dim OutLookApp As New Microsoft.Office.Interop.Outlook.Application()

                    Dim explorer As Microsoft.Office.Interop.Outlook.Explorer = OutLookApp.ActiveExplorer()
                    If Not (explorer Is Nothing) Then
                        ' The last argument makes the bar temporary, and Delete removes it once
                        ' the button has executed.
                        Dim commandBar As CommandBar = explorer.CommandBars.Add("MyCallbackProxy", , , True)
                        Dim control As CommandBarControl = commandBar.Controls.Add(MsoControlType.msoControlButton, 1)
                        control.OnAction = Arguments(2)
                        control.Execute()
                        commandBar.Delete()
                    Else
                        ' This branch is reached when Outlook has no explorer window open.
                        MsgBox("Wrong Paramater or cannot Find Macro [" + Arguments(2) + "] in active focused [" + Arguments(1) + "] Window", MsgBoxStyle.Critical, "MACRO EXECUTE | GARTEVO")
                    End If

                ' Any unrecognised keyword is treated as WORD.
                Case Else

                    ' default behaviour
                    Dim wordApp As Microsoft.Office.Interop.Word.Application = TryCast(Runtime.InteropServices.Marshal.GetActiveObject("Word.Application"), Microsoft.Office.Interop.Word.Application)
                    Executable_file = wordApp.ActiveDocument.FullName
                    Dim myMacro As String = "'" & Executable_file & "'" & "!" & Arguments(2)
                    wordApp.Run(myMacro)

            End Select
        Catch e As Exception
            ' The exception text follows a blank line, after the macro name and the application
            ' keyword.
            MsgBox("Critical Error with [" + Arguments(2) + "] in active focused [" + Arguments(1) + "] Window" + vbCrLf + vbCrLf + e.Message, MsgBoxStyle.Critical, "MACRO EXECUTE | GARTEVO")

        End Try
    End Sub

End Module
