' Holds program-wide state as public module fields that other parts of the program share, plus
' helpers that work on it. File names are split into folder, base name and extension by scanning
' for the platform path separator. UpdateSysPipeMess stores those four parts in the current user's
' registry through AddNewRegedit, and OpenSysPipeMess reads them back through ReadNewRegedit into
' the same fields, so a name saved in one session can be restored in the next. FieldValueAllowed
' checks a value against a list of allowed codes and labels, PrintExameError writes a failure note
' to the report open as file number 1, and InitPipeDataMess fills the name and code tables, which
' stay empty until it runs.
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Math
Module Module1

    Public ExameTypeStr As String

    ''' <summary>
    ''' UpdateSysPipeMess and OpenSysPipeMess both set these four fields together, each mirroring
    ''' one value under the same registry key.
    ''' </summary>
    Public SysPipeFileNamePathStrFull As String  '当前系统文件的完整路径
    Public SysPipeFileNameStrFull As String    '当前系统文件名的完整路径
    Public SysPipeFileExtrNameStr As String    '当前系统文件的扩展名
    Public SysPipeFileNameStr As String      '当前系统文件的文件名
    Public NewCSFileNameStr As String   '测试数据
    Public SysUserFileNameStrFull As String   '当前系统文件的完整路径
    Public CurrentPathStr As String   '当前操作系统第一层的完整路径
    Public NewFileNameStr As String
    Public NewPathStr As String
    Public XLMCStr As String
    Public XLDMStr As String
    Public SqlStr As String
    Public RowNum As Long
    Public CowNum As Long
    Public BDH As String
    Public SDH As String
    Public PDH As String
    Public ADH As String
    Public RecNum As Long
    Public RecID As Long
    Public PipePointBM As String
    Public PipeLineBM As String
    Public BlockNameStr As String
    ''' <summary>
    ''' Declared with upper bound 3, so each array holds four entries. InitPipeDataMess fills the
    ''' name and code arrays by matching index, so index 2 pairs 污水 with WS.
    ''' </summary>
    Public PipePSName(3) As String
    Public PipePSCode(3) As String
    Public PipePSQSDW(3) As String
    Public PipePSColor(3) As Integer
    ''' <summary>
    ''' An upper bound of 2 gives three elements, indices 0 to 2.
    ''' </summary>
    Public StartPoint(2) As Double
    Public EndPoint(2) As Double
    ''' <summary>
    ''' Upper bound 7 gives eight entries.
    ''' </summary>
    Public PipeBZLXStr(7) As String  '管点标注类型
    Public Pi As Object = 3.1415926535
    Public MidPoint(2) As Double
    Public InsertPoint(2) As Double
    Public CirclePoint(2) As Double
    Public TextPoint(2) As Double
    Public BasicPoint(2) As Double
    ''' <summary>
    ''' These data objects are module-level, so every caller that uses them shares the same
    ''' instance.
    ''' </summary>
    Public Conn As OleDbConnection
    Public ConnCS As OleDbConnection
    Public ConnNew As OleDbConnection
    Public objDa As OleDbDataAdapter
    Public objDs As DataSet
    Public objCmd As OleDbCommand
    Public objCmd1 As OleDbCommand
    Public objCmd2 As OleDbCommand
    Public objDt As DataTable
    Public objRd As OleDbDataReader
    Public objRdLine As OleDbDataReader
    Public objRdPoint As OleDbDataReader
    Public objRd1 As OleDbDataReader
    Public objRd2 As OleDbDataReader
    Public MyRow As DataRow
    Public TextRotate As Double
    Public BlockRotate As Double
    Public LineRotate As Double
    Public LineLen As Double
    Public LineAngle As Double
    Public TextHeightNum As Double
    Public DrawScaleNum As Double
    Public DTZ As String
    Public FSW As String
    Public DtzFsw As String
    Public MessOutStr As String
    Public VarAttributes As Object
    Public OffsetObj As Object
    Public FieldNameStr As String
    Public FieldTypeStr As String
    Public FieldLenNum As Integer
    Public CoorStartX As Double
    Public CoorStartY As Double
    Public CoorEndX As Double
    Public CoorEndY As Double
    Public TFHAllStr As String
    Public ShowPictureStr As String
    Public WrongFileNameStr As String
    Public TabNameStr As String
    Public NKJCMessStr As String
    Public NKJCXMBHStr As String
    Public NKJCXMMCStr As String
    Public NKJCDLMCStr As String
    Public NKJCSPMCStr As String

    Public AddRecTF As Boolean
    Public MaxRecNum As Long
    Public QXBHNum As Long
    Public DateStr As String
    Public ExameTimeStr As String

    Function AddNewRegedit(ByVal PrimaryKey As String, ByVal PathSstr As String, ByVal NameSstr As String, ByVal DataSstr As String) As Boolean
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim DefaultKey As Microsoft.Win32.RegistryKey
        ' The default key is created under the current user on every call. It is also the key
        ' written when PrimaryKey matches none of the five hive names.
        DefaultKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("用户信息")
        RegKey = DefaultKey
        Try
            ' UCase makes the hive name case-insensitive, so "hkey_current_user" is accepted.
            Select Case UCase(PrimaryKey)
                Case "HKEY_CLASSES_ROOT"
                    ' CreateSubKey opens the path if it exists and creates it otherwise. If a hive
                    ' cannot be written without more rights, the exception goes to Catch and the
                    ' result is False.
                    RegKey = Registry.ClassesRoot.CreateSubKey(PathSstr)
                Case "HKEY_CURRENT_USER"
                    RegKey = Registry.CurrentUser.CreateSubKey(PathSstr)
                Case "HKEY_LOCAL_MACHINE"
                    RegKey = Registry.LocalMachine.CreateSubKey(PathSstr)
                Case "HKEY_USERS"
                    RegKey = Registry.Users.CreateSubKey(PathSstr)
                Case "HKEY_CURRENT_CONFIG"
                    RegKey = Registry.CurrentConfig.CreateSubKey(PathSstr)
            End Select
            ' The value is stored as a string.
            RegKey.SetValue(NameSstr, DataSstr)
            Return True
        Catch
            Return False
        Finally
            ' Both keys are released: the one written and the default opened first.
            If Not RegKey Is Nothing Then RegKey.Close()
            DefaultKey.Close()
        End Try
    End Function

    Function ReadNewRegedit(ByVal PrimaryKey As String, ByVal PathSstr As String, ByVal NameSstr As String) As String
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim DefaultKey As Microsoft.Win32.RegistryKey
        ' OpenSubKey opens read-only and returns Nothing when the key is absent.
        DefaultKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("用户信息")
        RegKey = DefaultKey
        Try
            ' If the default key is absent and no hive name matches, GetValue is called on
            ' Nothing. The exception is caught and "" is returned.
            Select Case UCase(PrimaryKey)
                Case "HKEY_CLASSES_ROOT"
                    RegKey = Registry.ClassesRoot.OpenSubKey(PathSstr)
                Case "HKEY_CURRENT_USER"
                    RegKey = Registry.CurrentUser.OpenSubKey(PathSstr)
                Case "HKEY_LOCAL_MACHINE"
                    RegKey = Registry.LocalMachine.OpenSubKey(PathSstr)
                Case "HKEY_USERS"
                    RegKey = Registry.Users.OpenSubKey(PathSstr)
                Case "HKEY_CURRENT_CONFIG"
                    RegKey = Registry.CurrentConfig.OpenSubKey(PathSstr)
            End Select
            ' A missing value name gives Nothing, and CStr turns that into "". A caller therefore
            ' cannot tell a missing value from an empty one.
            Return CStr(RegKey.GetValue(NameSstr))
        Catch
            Return ""
        Finally
            ' Both keys are released: the one read and the default opened first.
            If Not RegKey Is Nothing Then RegKey.Close()
            If Not DefaultKey Is Nothing Then DefaultKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns everything up to and including the last path separator ("\" on Windows), so
    ''' "C:\data\f.dbf" gives "C:\data\". A name with no separator gives "".
    ''' </summary>
    Function ReturnFilePathStr(ByVal FileStr As String) As String
        Dim Str1 As String
        Dim SeparatorStr As String
        Dim CharPos As Integer
        Str1 = FileStr '获得文件名
        SeparatorStr = IO.Path.DirectorySeparatorChar
        Do
            ' Each pass drops everything up to the first remaining separator, so the loop ends
            ' holding only the last segment.
            CharPos = InStr(Str1, SeparatorStr)
            If CharPos = 0 Then Exit Do '找不到路径分隔符
            Str1 = Mid(Str1, CharPos + 1) '截取形如：f.dbf
        Loop
        ' The path length is the total length minus the last segment. For "C:\data\" the last
        ' segment is "", so the whole string comes back.
        Return Mid(FileStr, 1, Len(FileStr) - Len(Str1))  '输出文件的完整路径
    End Function

    ''' <summary>
    ''' Returns the text before the first dot of the last segment, so "C:\data\f.v2.dbf" gives "f".
    ''' A segment with no dot comes back whole.
    ''' </summary>
    Function ReturnFileName(ByVal FileStr As String) As String
        Dim Str1 As String
        Dim SeparatorStr As String
        Dim CharPos As Integer
        Str1 = FileStr '获得文件名
        SeparatorStr = IO.Path.DirectorySeparatorChar
        Do
            CharPos = InStr(Str1, SeparatorStr)
            If CharPos = 0 Then Exit Do '找不到路径分隔符
            Str1 = Mid(Str1, CharPos + 1) '截取形如：f.dbf
        Loop
        ' The dot is searched in the last segment only, so a dot in a folder name is ignored.
        CharPos = InStr(Str1, ".")
        If CharPos = 0 Then Return Str1
        Return Mid(Str1, 1, CharPos - 1)   '输出文件名
    End Function
    ''' <summary>
    ''' Returns the text after the first dot of the last segment, so "C:\data\f.v2.dbf" gives
    ''' "v2.dbf". With no dot, CharPos is 0 and Mid from 1 returns the whole segment, so
    ''' "C:\data\readme" gives "readme".
    ''' </summary>
    Function ReturnFileExtrName(ByVal FileStr As String) As String
        Dim Str1 As String
        Dim SeparatorStr As String
        Dim CharPos As Integer
        Str1 = FileStr '获得文件名
        SeparatorStr = IO.Path.DirectorySeparatorChar
        Do
            CharPos = InStr(Str1, SeparatorStr)
            If CharPos = 0 Then Exit Do '找不到路径分隔符
            Str1 = Mid(Str1, CharPos + 1) '截取形如：f.dbf
        Loop
        CharPos = InStr(Str1, ".")
        Return Mid(Str1, CharPos + 1)   '输出文件名的扩展名
    End Function

    Function UpdateSysPipeMess(ByVal FileNameStr As String) As Boolean
        Try
            SysPipeFileNameStrFull = FileNameStr
            SysPipeFileNamePathStrFull = ReturnFilePathStr(FileNameStr)
            SysPipeFileExtrNameStr = ReturnFileExtrName(FileNameStr)
            SysPipeFileNameStr = ReturnFileName(FileNameStr)
            ' Writes the four parts under the same key and value names that OpenSysPipeMess reads
            ' back.
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFileNameStr", SysPipeFileNameStrFull)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFilePathStr", SysPipeFileNamePathStrFull)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFileExtrStr", SysPipeFileExtrNameStr)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFileName", SysPipeFileNameStr)
            Return True
        Catch
            Return False
        End Try
    End Function

    Function OpenSysPipeMess() As Boolean
        Try
            ' A value that was never saved comes back as "", so the field is cleared rather than
            ' left unchanged.
            SysPipeFileNameStrFull = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFileNameStr")
            SysPipeFileNamePathStrFull = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFilePathStr")
            SysPipeFileExtrNameStr = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFileExtrStr")
            SysPipeFileNameStr = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "PipeFileName")
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Notes in report file 1 that the check of TabName stopped on the error just caught, so the
    ''' table is not shown as clean, and closes the reader the error left open, if any.
    ''' </summary>
    Sub PrintExameError(ByVal TabName As String, ByVal Reader As OleDbDataReader)
        ' The reader is closed before the note is printed.
        If Not Reader Is Nothing Then Reader.Close()
        ' Err.Description holds the error most recently raised, so the note is only meaningful
        ' when this is called straight from the Catch block. File number 1 must already be open
        ' for output, or Print raises an error.
        Print(1, "【" & TabName & "】检查出错，未能检查完毕：" & Err.Description & vbCrLf)
    End Sub

    ''' <summary>
    ''' True when Value is a whole entry of the allowed list, one of its "/" alternatives, or the
    ''' code or label of an entry written "code-label", "code、label" or "code(label)": for
    ''' "1-圆形；2-矩形", "2", "矩形" and "2-矩形" pass, "形" and "1-圆形；2" do not. An empty value
    ''' passes, as check 2 reports the fields left empty.
    ''' </summary>
    Function FieldValueAllowed(ByVal AllowedStr As String, ByVal Value As String) As Boolean
        If Value = "" Then Return True
        ' Entries are split on the ASCII comma and on the full-width semicolon and comma.
        For Each Entry As String In AllowedStr.Split(","c, "；"c, "，"c)
            ' The "/" alternatives and the whole entry are compared as written, spaces included.
            ' Only the code and label below are trimmed.
            Dim Names As New List(Of String)(Entry.Split("/"c))
            Names.Add(Entry)
            ' The search starts at index 1, so a separator in the first position is never taken as
            ' the cut and the code is never empty. Math.Min keeps the start at 0 for an empty
            ' entry, since 1 would be past its end.
            Dim Cut As Integer = Entry.IndexOfAny({"-"c, "、"c, "("c, "（"c}, Math.Min(1, Entry.Length))
            If Cut > 0 Then
                ' For "3(方形)", Cut is 1, the rest "方形)" is trimmed of brackets to "方形", and the
                ' code is "3".
                Dim Label As String = Entry.Substring(Cut + 1).Trim(" "c, "("c, ")"c, "（"c, "）"c)
                Names.Add(Entry.Substring(0, Cut).Trim())
                Names.Add(Label)
                ' A label can itself list choices, so "2-矩形/方形" also accepts "方形".
                Names.AddRange(Label.Split("、"c, "/"c))
            End If
            ' List.Contains compares strings exactly, so case and full-width characters must
            ' match.
            If Names.Contains(Value) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only the name and code arrays are filled here, and the function returns True as an Object.
    ''' </summary>
    Function InitPipeDataMess()
        PipePSName(0) = "合流"
        PipePSName(1) = "雨水"
        PipePSName(2) = "污水"
        PipePSName(3) = "排水"

        PipePSCode(0) = "HS"
        PipePSCode(1) = "YS"
        PipePSCode(2) = "WS"
        PipePSCode(3) = "PS"
        Return True
    End Function

End Module
