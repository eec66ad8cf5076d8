' Stores typed values in one INI file, whose path is fixed when the object is built, through the
' Windows kernel32 private-profile functions. Each writer turns its value into text and calls
' WritePrivateProfileString. Each reader goes through GetValue, which gets the stored text from
' GetPrivateProfileString. The reader then converts that text back and returns the caller's
' default when a key is missing or when the conversion throws.
Imports System.Text

Public Class ClassINI

    Private IniFile As String

    Public Sub New(ByVal filename As String)
        IniFile = filename
    End Sub

    Public Sub WriteStringKeyValue(ByVal section As String, ByVal key As String, ByVal value As String)
        Try
            ' If the call throws, the catch writes the same key again with an empty value.
            WritePrivateProfileString(section, key, value, IniFile)
        Catch ex As Exception
            WritePrivateProfileString(section, key, "", IniFile)
        End Try
    End Sub
    Public Sub WriteBooleanKeyValue(ByVal section As String, ByVal key As String, ByVal value As Boolean)
        Try
            If value Then
                ' Booleans are stored as the words "да" and "нет", and ReadBooleanKeyValue counts
                ' only "да" as True.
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
            WritePrivateProfileString(section, key, value.ToString, IniFile)
        Catch ex As Exception
            WritePrivateProfileString(section, key, "", IniFile)
        End Try
    End Sub
    Public Sub WriteDateKeyValue(ByVal section As String, ByVal key As String, ByVal value As Date)
        Try
            ' The date text is also culture-formatted and is parsed back by Convert.ToDateTime in
            ' ReadDateKeyValue under the current culture.
            WritePrivateProfileString(section, key, value.ToString(), IniFile)
        Catch ex As Exception
            WritePrivateProfileString(section, key, "", IniFile)
        End Try
    End Sub
    Private Function GetValue(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        ' The buffer's Capacity of 1500 is passed as nSize, so a longer stored value comes back
        ' truncated to fit the buffer.
        Dim retList As New StringBuilder(1500)
        ' When the section or key is missing, the API copies DefaultValue into the buffer, so the
        ' caller gets its default text back.
        GetPrivateProfileString(Section, Key, DefaultValue, retList, retList.Capacity, IniFile)
        Return retList.ToString
    End Function
    Public Function ReadStringKeyValue(ByVal section As String, ByVal key As String, ByVal def As String) As String
        Try
            Return GetValue(section, key, def)
        Catch ex As Exception
            Return def
        End Try
    End Function
    Public Function ReadBooleanKeyValue(ByVal section As String, ByVal key As String, ByVal def As Boolean) As Boolean
        Try
            ' An empty default lets a missing or blank key be told apart and answered with def.
            ' Any other text is True only when it equals "да", so "нет" or "yes" both give False.
            Dim sAns As String = GetValue(section, key, "")
            If sAns = "" Then
                Return def
            Else
                Return (sAns = "да")
            End If
        Catch ex As Exception
            Return def
        End Try

    End Function
    Public Function ReadNumberKeyValue(ByVal section As String, ByVal key As String, ByVal def As Double) As Double
        Try
            ' The default is passed as text, so a missing key returns CStr(def), which converts
            ' back to def. Stored text that cannot be parsed, such as "abc", makes Convert throw,
            ' and the catch returns def.
            Return Convert.ToDouble(GetValue(section, key, CStr(def)))
        Catch ex As Exception
            Return def
        End Try
    End Function
    Public Function ReadDateKeyValue(ByVal section As String, ByVal key As String, ByVal def As Date) As Date
        Try
            Return Convert.ToDateTime(GetValue(section, key, CStr(def)))
        Catch ex As Exception
            Return def
        End Try
    End Function
    ''' <summary>
    ''' The Alias binds writes to the ANSI entry point, so strings are marshalled as ANSI. The read
    ''' below is declared Auto and uses the platform's default character set.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
End Class
