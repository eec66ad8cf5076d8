' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.esriSystem (UID, property sets, names, clones, blob streams,
' progress bar, WKS points), with the members that PhotoGPX calls.
Namespace ESRI.ArcGIS.esriSystem

    Public Interface IUID
        Property Value As Object
    End Interface

    Public Class UID
        Implements IUID
        Public Property Value As Object Implements IUID.Value
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IPropertySet
    End Interface

    ''' <summary>
    ''' This stub's PropertySet has no members, so it cannot hold values, unlike the ArcGIS class,
    ''' which stores and returns named property values.
    ''' </summary>
    Public Class PropertySet
        Implements IPropertySet
    End Class

    Public Interface IName
        Function Open() As Object
    End Interface

    Public Interface IClone
        Function Clone() As IClone
    End Interface

    Public Interface IMemoryBlobStream
        Sub LoadFromFile(ByVal path As String)
    End Interface

    <Serializable>
    Public Class MemoryBlobStreamClass
        Implements IMemoryBlobStream
        Public Property Bytes As Byte() = New Byte() {}

        Public Sub LoadFromFile(ByVal path As String) Implements IMemoryBlobStream.LoadFromFile
            Bytes = IO.File.ReadAllBytes(path)
        End Sub
    End Class

    Public Interface IStepProgressor
        Property Position As Integer
        Property MaxRange As Integer
        Property Message As String
        Sub Show()
        Sub Hide()
        Sub OffsetPosition(ByVal offset As Integer)
    End Interface

    ''' <summary>The status bar's progress bar: keeps position, range and message and tells the host of each change.</summary>
    Public Class StepProgressor
        Implements IStepProgressor
        Private pos, max As Integer
        Private text As String = ""
        Public Property Visible As Boolean
        Public Event Changed As EventHandler

        Public Property Position As Integer Implements IStepProgressor.Position
            Get
                Return pos
            End Get
            Set(value As Integer)
                pos = Math.Min(value, max)
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property MaxRange As Integer Implements IStepProgressor.MaxRange
            Get
                Return max
            End Get
            Set(value As Integer)
                max = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Message As String Implements IStepProgressor.Message
            Get
                Return text
            End Get
            Set(value As String)
                text = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub Show() Implements IStepProgressor.Show
            Visible = True
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub Hide() Implements IStepProgressor.Hide
            Visible = False
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub OffsetPosition(ByVal offset As Integer) Implements IStepProgressor.OffsetPosition
            Position = pos + offset
        End Sub
    End Class

    <Serializable>
    Public Structure WKSPoint
        Public X, Y As Double
    End Structure

    <Serializable>
    Public Structure WKSPointZ
        Public X, Y, Z As Double
    End Structure

End Namespace
