' Reads and writes typed values in one INI file through the Windows private-profile API. The
' constructor fixes the file path. Each write method turns its value into text and passes it to
' kernel32. Each read method fetches text through GetValue and parses it, falling back to the
' caller's default when parsing throws. Booleans are stored as the words "да" and "нет".
Imports System.Runtime.InteropServices.Marshal
Imports System.Text

Public Class ClassINI

    Private IniFile As String
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Public Sub New(ByVal filename As String)

        MyBase.New
        IniFile = filename

    End Sub

    Public Sub WriteStringKeyValue(ByVal section As String, ByVal key As String, ByVal value As String)
        Try
            WritePrivateProfileString(section, key, value, IniFile)
        Catch ex As Exception
            ' On an exception the key is still written, with empty text in place of the value.
            WritePrivateProfileString(section, key, "", IniFile)
        End Try
    End Sub

    Public Sub WriteBooleanKeyValue(ByVal section As String, ByVal key As String, ByVal value As Boolean)
        Try
            If value = True Then
                WritePrivateProfileString(section, key, "да", IniFile)
            Else
                WritePrivateProfileString(section, key, "нет", IniFile)
            End If
        Catch ex As Exception
            WritePrivateProfileString(section, key, "нет", IniFile)
        End Try
    End Sub

    Public Sub WriteNumberKeyValue(ByVal section As String, ByVal key As String, ByVal value As Double)
        Try
            WritePrivateProfileString(section, key, value.ToString(), IniFile)
        Catch ex As Exception
            WritePrivateProfileString(section, key, "", IniFile)
        End Try
    End Sub

    Public Sub WriteDateKeyValue(ByVal section As String, ByVal key As String, ByVal value As Date)
        Try
            ' The default Date text keeps whole seconds only, so fractional seconds are lost on a
            ' round trip.
            WritePrivateProfileString(section, key, value.ToString(), IniFile)
        Catch ex As Exception
            WritePrivateProfileString(section, key, "", IniFile)
        End Try
    End Sub

    Private Function GetValue(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String

        ' The API truncates values longer than this buffer, so text past about 1500 characters is
        ' cut off.
        Dim sb As New StringBuilder(1500)
        GetPrivateProfileString(Section, Key, DefaultValue, sb, sb.Capacity, IniFile)
        Return sb.ToString()

    End Function

    Public Function ReadStringKeyValue(ByVal section As String, ByVal key As String, ByVal def As String) As String
        Dim res As String
        Try
            res = GetValue(section, key, def)
        Catch ex As Exception
            res = def
        End Try
        Return res
    End Function

    Public Function ReadBooleanKeyValue(ByVal section As String, ByVal key As String, ByVal def As Boolean) As Boolean
        Dim res As Boolean
        Try
            Dim val As String = GetValue(section, key, "")
            ' Empty text is treated as absent or blank, so def is used. Any other text is True
            ' only when it equals "да", so other non-empty text reads as False.
            If val = "" Then res = def Else res = (val = "да")
        Catch ex As Exception
            res = def
        End Try
        Return res
    End Function

    Public Function ReadNumberKeyValue(ByVal section As String, ByVal key As String, ByVal def As Double) As Double
        Dim res As Double
        Dim val As String = ""
        Try
            val = GetValue(section, key, def)
            res = Convert.ToDouble(val)
        Catch ex As Exception
            res = def
        End Try
        Return res
    End Function

    Public Function ReadDateKeyValue(ByVal section As String, ByVal key As String, ByVal def As Date) As Date
        Dim res As Date
        Dim val As String = ""
        Try
            ' As with numbers, a missing key returns def's text form, which is parsed back to a
            ' date. Unparsable text falls to def through the Catch.
            val = GetValue(section, key, def)
            res = Convert.ToDateTime(val)
        Catch ex As Exception
            res = def
        End Try
        Return res
    End Function

End Class
