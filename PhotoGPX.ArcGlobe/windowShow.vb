Imports System.Collections.Generic
Imports System.Windows.Forms

Imports ESRI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcScene
Imports ESRI.ArcGIS.ArcGlobe
Imports ESRI.ArcGIS.GlobeCore
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Analyst3D

Public Class windowShow
    Dim Lays As List(Of IFeatureLayer)
    Dim geoData As IGeoDataset
    Dim Photos As List(Of PhotoClass) 'сюда поместим все данные об отображаемых фотографиях
    Dim oldAngle As Double

    ' Вход
    Public Sub Prepare(ByVal Layers As List(Of IFeatureLayer))
        If TypeOf (varAddIn.App) Is IMxApplication Then
            ' Сохраняем разворот карты
            Dim vMap As IActiveView = varAddIn.GetMap()
            ' Saved once per Prepare, before any photo rotates the map, so closing can put back
            ' the user's own rotation.
            oldAngle = vMap.ScreenDisplay.DisplayTransformation.Rotation
        End If

        ' Слои
        Lays = Layers
        cbLayer.Items.Clear()
        For Each vLay As IFeatureLayer In Layers
            cbLayer.Items.Add(vLay.Name)
        Next
        ' Layers must hold at least one layer. Setting the index raises
        ' cbLayer_SelectedIndexChanged, which loads the photos.
        cbLayer.SelectedIndex = 0
    End Sub

    ' При закрытии
    Private Sub windowShow_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing only hides the form, so the instance, its layers and its photo list survive and
        ' the next Prepare can reuse it.
        e.Cancel = True

        ' Сохраняем положение на экране
        varAddIn.Setting.ShowLeft = Me.Left
        varAddIn.Setting.ShowTop = Me.Top
        varAddIn.Setting.ShowWidth = Me.Width
        varAddIn.Setting.ShowHeight = Me.Height
        varAddIn.Setting.WriteSetting()

        If TypeOf (varAddIn.App) Is IMxApplication Then
            ' Восстанавливаем разворот карты
            Dim vMap As IActiveView = varAddIn.GetMap()
            ' Restores the rotation saved in Prepare, undoing the turns made by PositionMap while
            ' browsing.
            vMap.ScreenDisplay.DisplayTransformation.Rotation = oldAngle
            vMap.Refresh()
        End If

        Me.Hide()
    End Sub

    ' Кнопка первая
    Private Sub buFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buFirst.Click
        ' A layer without photos leaves the list empty and nothing to select.
        If cbPhoto.Items.Count > 0 Then cbPhoto.SelectedIndex = 0
    End Sub
    ' Кнопка предыдущая
    Private Sub buPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buPrev.Click
        If cbPhoto.SelectedIndex > 0 Then cbPhoto.SelectedIndex -= 1
    End Sub
    ' Кнопка следующая
    Private Sub buNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buNext.Click
        ' Stops at the last photo instead of wrapping around.
        If cbPhoto.SelectedIndex < cbPhoto.Items.Count - 1 Then cbPhoto.SelectedIndex += 1
    End Sub
    ' Кнопка последняя
    Private Sub buLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buLast.Click
        cbPhoto.SelectedIndex = cbPhoto.Items.Count - 1
    End Sub

    ' Выбран другой слой
    Private Sub cbLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLayer.SelectedIndexChanged
        ' Clearing the items in Prepare raises this event with -1.
        If cbLayer.SelectedIndex = -1 Then Exit Sub

        ' Нет данных о фотографиях, создаем
        If Photos Is Nothing Then Photos = New List(Of PhotoClass)

        ' Переходим к выбранному слою
        Dim vLay As IFeatureLayer = Lays(cbLayer.SelectedIndex)
        If vLay Is Nothing Then Exit Sub
        Dim vFC As IFeatureClass = vLay.FeatureClass
        geoData = vFC 'сюда нам пригодится таблица
        If vFC Is Nothing Then Exit Sub

        ' Перебираем записи
        Dim vFCur As IFeatureCursor = vFC.Search(Nothing, False)
        Dim vFeat As IFeature = vFCur.NextFeature
        Photos.Clear() 'Очищаем данные о фотографиях
        Do While Not vFeat Is Nothing
            Dim p As New PhotoClass
            p.Shape = vFeat.Shape 'получением geometry
            ' Every layer must have fields with exactly these names. FindField returns -1 for a
            ' missing one.
            p.PathFileName = vFeat.Value(vFeat.Fields.FindField("Файл"))
            p.DateCreate = vFeat.Value(vFeat.Fields.FindField("Дата"))
            p.Longitude = vFeat.Value(vFeat.Fields.FindField("Долгота"))
            p.Latitude = vFeat.Value(vFeat.Fields.FindField("Широта"))
            p.Height = vFeat.Value(vFeat.Fields.FindField("Высота"))
            p.Angle = vFeat.Value(vFeat.Fields.FindField("Угол"))
            ' Photos and cbPhoto are filled in the same order, so cbPhoto's index is also the
            ' index into Photos.
            Photos.Add(p) ' Отложим для дальнейшей обработки
            vFeat = vFCur.NextFeature
        Loop
        If Runtime.InteropServices.Marshal.IsComObject(vFCur) Then Runtime.InteropServices.Marshal.ReleaseComObject(vFCur)

        ' Выведем искомые фотографии (при большом количестве, это затормозит прорисовку формы)
        cbPhoto.Items.Clear()
        For Each p As PhotoClass In Photos
            cbPhoto.Items.Add(p.FileName)
        Next
        If cbPhoto.Items.Count > 0 Then cbPhoto.SelectedIndex = 0
        cbPhoto_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ' Выбрана другая фотография
    Private Sub cbPhoto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPhoto.SelectedIndexChanged
        ' Получили новую фотографию
        If cbPhoto.SelectedIndex = -1 Then Exit Sub 'Индекс не выбран
        Dim p As PhotoClass = Photos(cbPhoto.SelectedIndex)
        PhotoStatus(p) 'покажем сведения по текущей фотографии
        PhotoImage(p) 'выведем фотографию

        ' Переставим карту (если это карта или сцена)
        If TypeOf (varAddIn.App) Is IMxApplication Then PositionMap(p)
        If TypeOf (varAddIn.App) Is ISxApplication Then PositionScene(p)
        If TypeOf (varAddIn.App) Is IGMxApplication Then PositionGlobe(p)
    End Sub

    ' Информация
    Private Sub PhotoStatus(ByVal p As PhotoClass)
        ' The index is shown 1-based, e.g. index 2 of 10 photos gives "3 (из 10)".
        laCount.Text = (cbPhoto.SelectedIndex + 1).ToString + " (из " + Photos.Count.ToString + ")"
        laPhoto.Text = p.PathFileName
    End Sub

    ' Вывод фотографии
    Private Sub PhotoImage(ByVal p As PhotoClass)
        ' The picture box is on top of Label1 and both fill the form. Hiding the picture box for a
        ' missing or unreadable file reveals Label1's message.
        If IO.File.Exists(p.PathFileName) Then
            ' Пробуем загрузить картинку
            Try
                pbPhoto.Load(p.PathFileName)
                pbPhoto.Visible = True
                ' Покажем хинт
                Dim nam As String = "Дата: " + p.FormatDateCreate + vbCrLf
                nam += "Направление съемки: " + p.FormatAngle + vbCrLf
                nam += vbCrLf
                nam += "Долгота: " + p.FormatLongitude + vbCrLf
                nam += "Широта: " + p.FormatLatitude + vbCrLf
                nam += "Высота: " + p.Height.ToString
                ttPhoto.SetToolTip(pbPhoto, nam)
            Catch ex As Exception
                pbPhoto.Visible = False
            End Try
        Else
            pbPhoto.Visible = False
        End If
    End Sub

    ' Переставляем экран при просмотре карты
    Private Sub PositionMap(ByVal p As PhotoClass)
        ' Получаем охват точкой (px=py)
        Dim pExt As New Envelope
        ' A point's envelope has zero width and height, so the widening below alone sets the size
        ' of the view.
        p.Shape.QueryEnvelope(pExt)

        ' Увеличиваем его для обзора фотографий
        ' Получаем размеры экрана
        Dim vMap As IActiveView = varAddIn.GetMap()
        Dim sExt As IEnvelope = vMap.Extent
        Dim sWidth, sHeight As Double

        ' Проекция не задана, значит экран во весь план
        ' Если на карте нет фрейма, у подложки также не задана система координат
        If Not sExt.SpatialReference Is Nothing Then
            ' Экран знает, если он в градусах, спроецируем проинтервалы в 500 м (на 2 мм примерно)
            ' The view's size is taken in the point's units, whichever system the map has.
            If sExt.SpatialReference.Name <> p.Shape.SpatialReference.Name Then sExt.Project(p.Shape.SpatialReference)
            sWidth = sExt.Width
            sHeight = sExt.Height
        Else
            ' With no coordinate system, the view is set to 500×500 units around the point, ±250
            ' each way.
            sWidth = 500
            sHeight = 500
        End If

        ' Centres the view on the photo and keeps the current view size. E.g. a 2000×1000 view
        ' becomes point ±1000 by ±500.
        pExt.XMin -= sWidth / 2
        pExt.XMax += sWidth / 2
        pExt.YMin -= sHeight / 2
        pExt.YMax += sHeight / 2

        ' Отображаем выделенную область
        varAddIn.ZoomMap(varAddIn.GetExtent(pExt))

        ' Поворачиваем карту согласно азимуту при съемки
        vMap.ScreenDisplay.DisplayTransformation.Rotation = p.Angle
    End Sub

    ' Переставляем камеру для просмотра сцены
    Private Sub PositionScene(ByVal p As PhotoClass)
        Dim pPt As IPoint = p.Shape ' Точка установки
        ' A point without Z is treated as lying at height 0.
        If Not CType(pPt, IZAware).ZAware Then
            CType(pPt, IZAware).ZAware = True
            pPt.Z = 0
        End If

        ' Направление съемки
        Dim angle As Double = p.Angle ' 0 - Север
        ' Углы поворота с градусов в радианы
        Dim dAngle As Double

        ' Начало и конец взгляда из камеры (2*pi - круг)
        Dim x1, y1 As Double
        Dim pObj As IPoint
        Dim pTar As IPoint

        ' Азимут с запада по часовой стрелке, перевернутый Azimut=270-Angle
        dAngle = (270 - angle) * Math.PI / 180 ' в радианах
        x1 = pPt.X + Math.Cos(dAngle) * 20
        y1 = pPt.Y + Math.Sin(dAngle) * 20
        pObj = New Point
        pObj.X = x1
        pObj.Y = y1
        CType(pObj, IZAware).ZAware = True
        ' The target is 2 units higher than the observer, so the view tilts slightly upward.
        pObj.Z = pPt.Z + 1

        ' Азимут с севера по часовой стрелке, перевернутый Azimut=90-Angle
        dAngle = (90 - angle) * Math.PI / 180 ' в радианах
        x1 = pPt.X + Math.Cos(dAngle) * 10
        y1 = pPt.Y + Math.Sin(dAngle) * 10
        pTar = New Point
        pTar.X = x1
        pTar.Y = y1
        CType(pTar, IZAware).ZAware = True
        pTar.Z = pPt.Z + 3

        ' Переставим камеру
        Dim vMap As IActiveView = varAddIn.GetMap
        Dim VCam As ICamera = varAddIn.View3D_GetViewer(vMap).Camera

        ' Проекция
        Dim sr As ISpatialReference = CType(vMap, IBasicMap).SpatialReference
        If Not sr Is Nothing Then
            ' Проецируем в проекцию карты
            If sr.Name <> pPt.SpatialReference.Name Then
                pObj.SpatialReference = pPt.SpatialReference
                pObj.Project(sr)
                pTar.SpatialReference = pPt.SpatialReference
                pTar.Project(sr)
            End If
        End If
        VCam.Observer = pObj
        VCam.Target = pTar
        vMap.Refresh()
    End Sub

    ' Переставляем камеру для просмотра глобуса
    Private Sub PositionGlobe(ByVal p As PhotoClass)
        Dim pPt As IPoint = p.Shape ' Точка установки
        If Not CType(pPt, IZAware).ZAware Then
            CType(pPt, IZAware).ZAware = True
            pPt.Z = 0
        End If

        ' Направление съемки
        Dim angle As Double = p.Angle ' 0 - Север
        ' Углы поворота с градусов в радианы
        Dim dAngle As Double

        ' Начало и конец взгляда из камеры (2*pi - круг)
        Dim x1, y1 As Double
        Dim pObj As IPoint
        Dim pTar As IPoint

        ' Азимут с запада по часовой стрелке, перевернутый Azimut=270-Angle
        dAngle = (270 - angle) * Math.PI / 180 ' в радианах
        ' Same geometry as the scene, but 50 units behind, and observer and target at the point's
        ' Z.
        x1 = pPt.X + Math.Cos(dAngle) * 50
        y1 = pPt.Y + Math.Sin(dAngle) * 50
        pObj = New Point
        pObj.X = x1
        pObj.Y = y1
        CType(pObj, IZAware).ZAware = True
        pObj.Z = pPt.Z

        ' Азимут с севера по часовой стрелке, перевернутый Azimut=90-Angle
        dAngle = (90 - angle) * Math.PI / 180 ' в радианах
        x1 = pPt.X + Math.Cos(dAngle) * 10
        y1 = pPt.Y + Math.Sin(dAngle) * 10
        pTar = New Point
        pTar.X = x1
        pTar.Y = y1
        CType(pTar, IZAware).ZAware = True
        pTar.Z = pPt.Z

        ' Переставим камеру (GlobeCore.IGlobeCamera)
        Dim vMap As IActiveView = varAddIn.GetMap
        Dim VCam As IGlobeCamera = varAddIn.View3D_GetViewer(vMap).Camera

        ' Проекция
        Dim sr As ISpatialReference = CType(vMap, IBasicMap).SpatialReference
        If Not sr Is Nothing Then
            ' Проецируем в проекцию карты
            If sr.Name <> pPt.SpatialReference.Name Then
                pObj.SpatialReference = pPt.SpatialReference
                pObj.Project(sr)
                pTar.SpatialReference = pPt.SpatialReference
                pTar.Project(sr)
            End If
        End If

        ' Перестановка
        Dim ExaggerationFactor As Double = CType(vMap, IScene).ExaggerationFactor
        ' Observer and target share one altitude, e.g. a factor of 1 gives 0.05, so the line of
        ' sight is level.
        Dim d As Double = ExaggerationFactor / 20

        VCam.OrientationMode = esriGlobeCameraOrientationMode.esriGlobeCameraOrientationGlobal
        ' Y is passed as latitude and X as longitude.
        VCam.SetObserverLatLonAlt(pObj.Y, pObj.X, d)
        VCam.SetTargetLatLonAlt(pTar.Y, pTar.X, d)
        vMap.Refresh()
    End Sub

End Class
