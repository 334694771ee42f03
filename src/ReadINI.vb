''' <summary>
''' Reads and writes single key values in Windows INI files through the ANSI kernel32
''' private-profile functions declared at the end of the class. Both helpers are Shared, so callers
''' such as SetMinKRTPS use them without an instance.
''' </summary>
Public Class ReadINI

  Public Shared Function sGetINI(ByVal sINIFile As String, ByVal sSection As String, _
                             ByVal sKey As String, ByVal sDefault As String) As String
    ' A 255-character buffer for the API to fill; longer stored values come back cut short.
    Dim s As String = Space(255)
    Dim i As Integer = GetPrivateProfileString(sSection, sKey, sDefault, s, 255, sINIFile)
    ' The API returns the number of characters copied, not counting the terminator, so this trims
    ' the unused padding. A missing key yields the copied default.
    Return s.Substring(0, i)
  End Function


  Public Shared Sub writeINI(ByVal sINIFile As String, ByVal sSection As String, _
                                 ByVal sKey As String, ByVal sValue As String)
    ' Line breaks become null characters, and the native call ends the string at the first null,
    ' so only the first line is written and the entry stays on one line.
    sValue = sValue.Replace(vbCr, vbNullChar)
    sValue = sValue.Replace(vbLf, vbNullChar)
    WritePrivateProfileString(sSection, sKey, sValue, sINIFile)
  End Sub


  'API to read INI file
  Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
                                                                                           ByVal lpKeyName As String, _
                                                                                           ByVal lpDefault As String, _
                                                                                           ByVal lpReturnedString As String, _
                                                                                           ByVal nSize As Integer, _
                                                                                           ByVal lpFileName As String) As Integer

  'API used to write the INI file
  Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
                                                                                                ByVal lpKeyName As String, _
                                                                                                ByVal lpString As String, _
                                                                                                ByVal lpFileName As String) As Integer


End Class
