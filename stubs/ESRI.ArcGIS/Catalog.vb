' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.Catalog and CatalogUI. The catalog dialog asks for a path in a
' plain prompt: to open, a geodatabase; to save, the new geodatabase's full path.
Imports System.Windows.Forms

Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
        ReadOnly Property FullName As String
    End Interface

    Public Class GxObject
        Implements IGxObject
        Public ReadOnly Property FullName As String Implements IGxObject.FullName

        Public Sub New(ByVal fullName As String)
            Me.FullName = fullName
        End Sub
    End Class

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
    End Interface

    Public Class EnumGxObject
        Implements IEnumGxObject
        Private ReadOnly items As Queue(Of IGxObject)

        Public Sub New(ByVal ParamArray objects As IGxObject())
            items = New Queue(Of IGxObject)(objects)
        End Sub

        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            Return If(items.Count = 0, Nothing, items.Dequeue())
        End Function
    End Class

    Public Interface IGxObjectFilter
        ReadOnly Property Description As String
    End Interface

    Public Class GxFilterFileGeodatabases
        Implements IGxObjectFilter
        Public ReadOnly Property Description As String = "File Geodatabases (*.gdb)" Implements IGxObjectFilter.Description
    End Class

End Namespace

Namespace ESRI.ArcGIS.CatalogUI

    Public Interface IGxDialog
        Property ObjectFilter As Catalog.IGxObjectFilter
        Property Title As String
        ReadOnly Property FinalLocation As Catalog.IGxObject
        ReadOnly Property Name As String
        Function DoModalOpen(ByVal parentHWnd As Integer, ByRef selection As Catalog.IEnumGxObject) As Boolean
        Function DoModalSave(ByVal parentHWnd As Integer) As Boolean
    End Interface

    Public Class GxDialog
        Implements IGxDialog
        Public Property ObjectFilter As Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property Title As String Implements IGxDialog.Title
        Public ReadOnly Property FinalLocation As Catalog.IGxObject Implements IGxDialog.FinalLocation
        Public ReadOnly Property Name As String Implements IGxDialog.Name

        ''' <summary>Shows the prompt; the path typed, or Nothing on cancel or an empty answer.</summary>
        Private Function Prompt() As String
            Using form As New Form With {.Text = Title, .Width = 520, .Height = 130, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent}
                ' The filter only supplies the prompt's label here, and any typed path is
                ' accepted, whereas the ArcGIS dialog lets the user pick only objects that the
                ' filter accepts.
                Dim label As New Label With {.Text = If(ObjectFilter Is Nothing, "", ObjectFilter.Description), .Left = 8, .Top = 8, .Width = 490}
                Dim edPath As New TextBox With {.Name = "edPath", .Left = 8, .Top = 30, .Width = 490}
                Dim ok As New Button With {.Name = "OK", .Text = "OK", .Left = 340, .Top = 60, .DialogResult = DialogResult.OK}
                Dim cancel As New Button With {.Name = "Cancel", .Text = "Cancel", .Left = 422, .Top = 60, .DialogResult = DialogResult.Cancel}
                form.Controls.AddRange(New Control() {label, edPath, ok, cancel})
                form.AcceptButton = ok
                form.CancelButton = cancel
                If form.ShowDialog() <> DialogResult.OK OrElse edPath.Text.Trim() = "" Then Return Nothing
                Return edPath.Text.Trim()
            End Using
        End Function

        ''' <summary>
        ''' This stub ignores parentHWnd, while ArcGIS uses it as the dialog's parent window.
        ''' </summary>
        Public Function DoModalOpen(ByVal parentHWnd As Integer, ByRef selection As Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Dim path = Prompt()
            If path Is Nothing Then Return False
            selection = New Catalog.EnumGxObject(New Catalog.GxObject(path))
            Return True
        End Function

        Public Function DoModalSave(ByVal parentHWnd As Integer) As Boolean Implements IGxDialog.DoModalSave
            Dim path = Prompt()
            If path Is Nothing Then Return False
            path = IO.Path.GetFullPath(path).TrimEnd(IO.Path.DirectorySeparatorChar)
            _FinalLocation = New Catalog.GxObject(IO.Path.GetDirectoryName(path))
            _Name = IO.Path.GetFileName(path)
            If _Name.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then _Name = IO.Path.GetFileNameWithoutExtension(_Name)
            Return True
        End Function
    End Class

End Namespace
