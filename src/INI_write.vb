Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Reads and writes INI values through the Windows ANSI profile API and, at startup, uses a stored
''' INI value to decide whether the command list is shown.
''' </summary>
Module INI_write
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Const INIfile As String = "bcd39.ini"
    Public Const PasswordKey As String = "46Qy6UK8m7z"
    ''' <summary>
    ''' Mode switch tested by Main: 0 makes List_cmd visible, and any other value hides it.
    ''' </summary>
    Public Run_SW As Integer
    '====================================================================================================================================
    Function ReadINI(ByRef section As String, ByRef key As String, ByRef fileNAME As String) As String
        Dim N As Integer
        Dim TMP As New VB6.FixedLengthString(1024)
        N = GetPrivateProfileString(section, key, "", TMP.Value, 1024, fileNAME)
        ' The API fills the 1024-character buffer and ends the text with a null, so only the part
        ' before the first null is returned.
        ReadINI = Left(TMP.Value, InStr(TMP.Value, vbNullChar) - 1)
    End Function
    '====================================================================================================================================
    Sub WriteIni(ByRef section As String, ByRef key As String, ByRef strng As String, ByRef fileNAME As String)

        Dim N As Integer
        N = WritePrivateProfileString(section, key, strng, fileNAME)
    End Sub
    '====================================================================================================================================
    <STAThread()> Sub Main()
        ' A match skips the dialog; otherwise the dialog runs modally, and Run_SW is tested only
        ' after it closes.
        If GetPassword() = PasswordKey Then
            Run_SW = 0
        Else
            frmDialogs.DefInstance.ShowDialog()
        End If
        If Run_SW = 0 Then
            frmMain.DefInstance.List_cmd.Visible = True
        Else
            frmMain.DefInstance.List_cmd.Visible = False
        End If
        ' The main form is shown modally, so Main returns only after it closes.
        frmMain.DefInstance.ShowDialog()
    End Sub

    Function GetPassword() As String
        Dim Section, Key, fileNAME As String
        On Error GoTo Err_log

        Section = "Passwd"
        Key = "Prompt"
        ' The INI file is looked up in the application's folder.
        fileNAME = VB6.GetPath + "\" + INIfile
        GetPassword = ReadINI(Section, Key, fileNAME)
        Exit Function

Err_log:

        ' On any error the function returns the text "True", which does not match the key, so Main
        ' shows the dialog.
        GetPassword = True

    End Function
End Module
