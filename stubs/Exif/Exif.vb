' Stand-in for LevDan.Exif (ExifTagCollection, ExifTag) and ExifWorks, which no registry serves: reads the
' photo's metadata with MetadataExtractor. GPS values come in the forms PhotoGPX parses, numbers in the
' current culture: GPSLatitude and GPSLongitude as 55°53'49.09", GPSAltitude as "152.5 m", GPSImgDirection
' as a number.
Imports MetadataExtractor
Imports MetadataExtractor.Formats.Exif

Namespace LevDan.Exif

    Public Class ExifTag
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property Value As String

        Public Sub New(ByVal fieldName As String, ByVal value As String)
            Me.FieldName = fieldName
            Me.Value = value
        End Sub
    End Class

    ''' <summary>Every metadata tag of a photo, named as its tag name without spaces (GPS Latitude: GPSLatitude).</summary>
    Public Class ExifTagCollection
        Implements IEnumerable(Of ExifTag)
        Private ReadOnly tags As New List(Of ExifTag)

        Public Sub New(ByVal fileName As String)
            For Each group In ImageMetadataReader.ReadMetadata(fileName)
                For Each tag In group.Tags
                    tags.Add(New ExifTag(tag.Name.Replace(" ", ""), ValueOf(group, tag)))
                Next
            Next
        End Sub

        Private Shared Function ValueOf(ByVal group As Directory, ByVal tag As Tag) As String
            If TypeOf group Is GpsDirectory Then
                Select Case tag.Type
                    Case GpsDirectory.TagLatitude, GpsDirectory.TagLongitude
                        Dim dms = group.GetRationalArray(tag.Type)
                        Return dms(0).ToDouble().ToString() & "°" & dms(1).ToDouble().ToString() & "'" & dms(2).ToDouble().ToString() & """"
                    Case GpsDirectory.TagAltitude
                        Return group.GetRational(tag.Type).ToDouble().ToString() & " m"
                    Case GpsDirectory.TagImgDirection
                        Return group.GetRational(tag.Type).ToDouble().ToString()
                End Select
            End If
            Return If(tag.Description, "")
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ExifTag) Implements IEnumerable(Of ExifTag).GetEnumerator
            Return tags.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace

''' <summary>The photo's EXIF dates.</summary>
Public Class ExifWorks
    Implements IDisposable
    Private directories As IReadOnlyList(Of Directory)

    Public Sub New(ByVal fileName As String)
        directories = ImageMetadataReader.ReadMetadata(fileName)
    End Sub

    ''' <summary>When the photo was taken; Date.MinValue when the photo does not say.</summary>
    Public ReadOnly Property DateTimeOriginal As Date
        Get
            Dim taken As Date
            Dim subIfd = directories.OfType(Of ExifSubIfdDirectory)().FirstOrDefault()
            If subIfd Is Nothing OrElse Not subIfd.TryGetDateTime(ExifDirectoryBase.TagDateTimeOriginal, taken) Then Return Date.MinValue
            Return taken
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        directories = Nothing
    End Sub
End Class
