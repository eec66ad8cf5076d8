Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Module module_Show
    ''' <summary>
    ''' Главная процедура модуля
    ''' </summary>
    Public Sub MasterShow(appGIS As IApplication)

        'Сохраняем приложение АрсГИС во внутренней переменной 
        varAddIn.App = appGIS

        'Находим нужные нам слои
        Dim layers As New List(Of IFeatureLayer)
        ' VerifyLayer returns False only when there is no map. Finding no photo layers gets a
        ' separate, informational message.
        If Not VerifyLayer(layers) Then
            MessageBox.Show("Нет доступа к содержимому карты", "Просмотр невозможен", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If layers.Count = 0 Then
            MessageBox.Show("Нет слоев с фотографиями", "Просмотр невозможен", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        'Открываем форму 
        If varAddIn.winShow Is Nothing Then
            ' Saved bounds are applied only when the window is first created. Later calls
            ' reuse it with its current position and size.
            varAddIn.winShow = New windowShow
            varAddIn.winShow.Left = varAddIn.Setting.ShowLeft
            varAddIn.winShow.Top = varAddIn.Setting.ShowTop
            varAddIn.winShow.Width = varAddIn.Setting.ShowWidth
            varAddIn.winShow.Height = varAddIn.Setting.ShowHeight
        End If
        ' The layer list is rebuilt on every call, so Prepare always gets the layers present
        ' now.
        varAddIn.winShow.Prepare(layers)
        varAddIn.winShow.Show()
    End Sub

    ''' <summary>
    ''' Проверяем наличие необходимых слоев фотографий
    ''' </summary>
    Private Function VerifyLayer(Layers As List(Of IFeatureLayer)) As Boolean
        'Проверка
        Dim bRes As Boolean = False

        'Выбираем карту 
        Dim map As IBasicMap = varAddIn.GetMap
        If map Is Nothing Then Exit Function

        'Проверка всех слоев на фотографий
        Dim classID As UID
        Dim enumLay As IEnumLayer
        Dim Lay As IFeatureLayer

        'Собираем список слоев из Карты
        classID = New UIDClass
        ' Only layers exposing this interface ID are enumerated. False keeps the search out of
        ' group layers.
        classID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
        enumLay = map.Layers(classID, False)

        'Проверяем все найденные слои
        Lay = enumLay.Next
        ' A layer qualifies only if its class is a point class with all fourteen fields.
        ' Poster layers fail the geometry test.
        Dim field() As String = {"Индекс", "Файл", "Файл2", "Дата", "Дата2", "Широта", "Долгота", "Широта2", "Долгота2", "Высота", "X", "Y", "Z", "Угол"}
        While Lay IsNot Nothing

            'Проверка на класс пространственного объекта
            If Lay.FeatureClass Is Nothing Then
                Lay = enumLay.Next
                Continue While
            End If

            'Проверка на геометрию 
            If Not (Lay.FeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint) Then
                Lay = enumLay.Next
                Continue While
            End If

            'Проверка на поля 
            For Each item As String In field
                ' FindField gives -1 for a missing field. Continue While leaves the field loop
                ' and goes on to the next layer, which is why Lay is advanced first.
                If Lay.FeatureClass.Fields.FindField(item) = -1 Then
                    Lay = enumLay.Next
                    Continue While
                End If
            Next

            'Добавляем слой
            Layers.Add(Lay)

            'Переходим к следующему слою
            Lay = enumLay.Next
        End While

        'Успешно собрали слои 
        bRes = True

        Return bRes
    End Function
End Module
