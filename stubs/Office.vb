' A plain stand-in for Office and for COM's running object table, which this machine lacks. It has only
' the members that the program calls. An application counts as running when the environment variable
' named after its ProgID, with the dot written as an underscore (Word_Application), holds the full name
' of its open file; Outlook's main window is open when Outlook_Application is set. Running a macro
' writes one line to standard output, such as: Word ran '/home/me/Report.docm'!Hello

Namespace Runtime.InteropServices
    Public Class Marshal
        ' Returns the running application that the ProgID names; throws as COM does when none runs.
        Public Shared Function GetActiveObject(progID As String) As Object
            If Environment.GetEnvironmentVariable(progID.Replace(".", "_")) Is Nothing Then
                Throw New System.Runtime.InteropServices.COMException("Operation unavailable", &H800401E3) ' MK_E_UNAVAILABLE
            End If
            Return Activator.CreateInstance(Type.GetType("Microsoft.Office.Interop." & progID))
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Interop
    ' The applications that have Run; each is named by the last part of its namespace.
    Public MustInherit Class OfficeApplication
        Private ReadOnly Name As String = Me.GetType().Namespace.Split("."c).Last()
        Protected ReadOnly OpenFile As New OfficeFile With {.FullName = Environment.GetEnvironmentVariable(Name & "_Application")}

        Public Sub Run(Macro As String)
            Console.WriteLine(Name & " ran " & Macro)
        End Sub
    End Class

    Public Class OfficeFile
        Public FullName As String
    End Class
End Namespace

Namespace Microsoft.Office.Interop.Word
    Public Class Application
        Inherits OfficeApplication
        Public ReadOnly ActiveDocument As OfficeFile = OpenFile
    End Class
End Namespace

Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Inherits OfficeApplication
        Public ReadOnly ActiveWorkbook As OfficeFile = OpenFile
    End Class
End Namespace

Namespace Microsoft.Office.Interop.Access
    Public Class Application
        Inherits OfficeApplication
        Public ReadOnly CurrentProject As OfficeFile = OpenFile
    End Class
End Namespace

Namespace Microsoft.Office.Interop.PowerPoint
    Public Class Application
        Inherits OfficeApplication
        Public ReadOnly ActivePresentation As OfficeFile = OpenFile
    End Class
End Namespace

Namespace Microsoft.Office.Interop.MSProject
    Public Class Application
        Inherits OfficeApplication
        Public ReadOnly ActiveProject As OfficeFile = OpenFile
    End Class
End Namespace

Namespace Microsoft.Office.Interop.Outlook
    Public Class Application
        Public Function ActiveExplorer() As Explorer
            If Environment.GetEnvironmentVariable("Outlook_Application") Is Nothing Then Return Nothing
            Return New Explorer
        End Function
    End Class

    Public Class Explorer
        Public ReadOnly CommandBars As New Core.CommandBars With {.Host = "Outlook"}
    End Class
End Namespace

Namespace Microsoft.Office.Core
    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    ' Command bars of the host application, whose controls run their OnAction macro in it.
    Public Class CommandBars
        Friend Host As String

        Public Function Add(Optional Name As Object = Nothing, Optional Position As Object = Nothing, Optional MenuBar As Object = Nothing, Optional Temporary As Object = Nothing) As CommandBar
            Return New CommandBar With {.Controls = New CommandBarControls With {.Host = Host}}
        End Function
    End Class

    Public Class CommandBar
        Public Controls As CommandBarControls

        ' No collection holds the bar, so there is nothing to remove it from.
        Public Sub Delete()
        End Sub
    End Class

    Public Class CommandBarControls
        Friend Host As String

        Public Function Add(Optional Type As Object = Nothing, Optional Id As Object = Nothing) As CommandBarControl
            Return New CommandBarControl With {.Host = Host}
        End Function
    End Class

    Public Class CommandBarControl
        Friend Host As String
        Public OnAction As String

        Public Sub Execute()
            Console.WriteLine(Host & " ran " & OnAction)
        End Sub
    End Class
End Namespace
