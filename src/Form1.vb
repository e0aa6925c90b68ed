''' <summary>
''' Runs a self-update of the application's files on a background thread that starts when the form
''' loads. `升级` fetches a server list of `folder&amp;name&amp;version` lines into the `shengji`
''' table and marks each row whose version differs from the local `配置.wb`. `下载文件()` then downloads
''' each marked row to `update\&lt;row&gt;.wb`, and `复制文件` copies those files into place and makes
''' the server list the new local list. Before each download, the current row index is written to
''' `断点续传.wb`, so a later run resumes there. All status and progress updates reach the UI through
''' `Me.Invoke` with the two delegate fields. The buttons build config text by hand.
''' </summary>
Public Class Form1
    Dim 升级线程 As New System.Threading.Thread(AddressOf 升级)
    Public Delegate Sub 状态(x As String)
    Private 改变状态 As New 状态(AddressOf 状态改变)
    ''' <summary>
    ''' Rows start at 1, and row 0 is unused. Column 1 is the file name, 2 the target folder, 3 the
    ''' server version, 4 the local version, and 5 holds "1" when the row must be downloaded.
    ''' </summary>
    Dim shengji(,) As String
    Public Delegate Sub 进度条(max As Integer, value As Integer)
    Private 改变进度条 As New 进度条(AddressOf 进度条改变)
    ''' <summary>
    ''' First row to download, read back from `断点续传.wb` when a previous run stopped partway.
    ''' </summary>
    Dim 升级续传 As Integer = 1
    Public Sub 进度条改变(max As Integer, value As Integer)
        ' Integer-to-Boolean conversion makes zero mean "leave unchanged", so `(n, 0)` sets only
        ' the maximum and `(0, i)` sets only the value.
        If max Then ProgressBar1.Maximum = max
        If value Then ProgressBar1.Value = value
    End Sub
    Public Sub 状态改变(x As String)
        Label1.Text = x
    End Sub
    Public Sub 续传()
        Dim 上次运行记录 As String = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\update\断点续传.wb")
        Dim 续传行 = Split(上次运行记录, vbNewLine)
        ReDim shengji(7, 续传行.Length - 1)
        Dim 分段() As String
        For i = 1 To 续传行.Length - 1
            分段 = Split(续传行(i), "&")
            For j = 0 To 7
                shengji(j, i) = 分段(j)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Keeps single-byte characters as they are and replaces every other character with its UTF-8
    ''' bytes in lowercase hex, e.g. 中 (bytes E4 B8 AD) becomes `%e4%b8%ad`.
    ''' </summary>
    Public Function 转码(ByVal wen As String) As String
        Dim zhuanma As String = ""
        For i As Integer = 1 To Len(wen)
            Dim 字节 = System.Text.Encoding.UTF8.GetBytes(Mid(wen, i, 1))
            If 字节.Length = 1 Then
                zhuanma = zhuanma & Mid(wen, i, 1)
            Else
                For r As Integer = 0 To 字节.Length - 1
                    zhuanma = zhuanma & "%" & Convert.ToString(字节(r), 16)
                Next
            End If
        Next
        Return zhuanma
    End Function

    ''' <summary>
    ''' Returns False instead of throwing, whatever the cause of the failure.
    ''' </summary>
    Public Function 下载文件(ByVal 源地址 As String, ByVal 新地址 As String) As Boolean
        Try
            Dim client As New System.Net.WebClient()
            client.Encoding = System.Text.Encoding.UTF8
            client.DownloadFile(源地址, 新地址)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Sub 升级()
        Try
            ' When a resume marker exists, only the start row is restored, and the `fwq.wb`
            ' already on disk is parsed again rather than downloaded.
            If System.IO.File.Exists(Application.StartupPath & "\update\断点续传.wb") Then
                升级续传 = Val(My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\update\断点续传.wb"))
            Else
                升级续传 = 1
                Me.Invoke(改变状态, "正在下载服务器配置")
                If Not System.IO.Directory.Exists(Application.StartupPath & "\update") Then System.IO.Directory.CreateDirectory(Application.StartupPath & "\update")
                If System.IO.File.Exists(Application.StartupPath & "\update\fwq.wb") Then System.IO.File.Delete(Application.StartupPath & "\update\fwq.wb")
                If Not 下载文件(My.Settings.升级服务器 & "grbsj.wb", Application.StartupPath & "\update\fwq.wb") Then
                    Me.Invoke(改变状态, "下载配置文件出错，可能网络不通或服务器暂停，请改日再试")
                    Exit Sub
                Else
                    Me.Invoke(改变状态, "服务器配置下载完毕,正在分析")
                End If

            End If

            Dim 配置内容 As String = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\update\fwq.wb")
            Dim 服务器配置行 = Split(配置内容, vbNewLine)
            ' Sized to the server list, so row `i` matches server line `i`. Blank lines leave
            ' their row empty, with no "1" flag, so later steps skip it.
            ReDim shengji(7, 服务器配置行.Length - 1)
            Dim 分段() As String
            For i = 1 To 服务器配置行.Length - 1
                If 服务器配置行(i) <> "" Then
                    分段 = Split(服务器配置行(i), "&")
                    ' Each line must be exactly `folder&name&version`, and any other shape stops
                    ' the whole update.
                    If 分段.Length <> 3 Then
                        Me.Invoke(改变状态, "抱歉，服务器数据已被破坏，已经停止升级，请改日再试。")
                        Exit Sub
                    End If
                    shengji(1, i) = 分段(1) '文件名
                    shengji(2, i) = 分段(0) '放置文件夹
                    shengji(3, i) = 分段(2) '文件版本号
                    shengji(5, i) = "1" '需要升级 初始val为1，表示升级，如果本地已经有了并且版本号一致，则清除
                End If
            Next
            Me.Invoke(改变状态, "服务器数据分析完毕，正在对比本地文件")

            If System.IO.File.Exists(Application.StartupPath & "\update\配置.wb") Then
                配置内容 = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\update\配置.wb")
                Dim 本地版本配置 = Split(配置内容, vbNewLine)
                Dim 配置分解字符() As String
                ' Local entries are matched by file name alone, ignoring the folder. An equal
                ' version string clears the download flag.
                For i = 1 To shengji.GetLength(1) - 1
                    For j = 0 To 本地版本配置.Length - 1
                        配置分解字符 = Split(本地版本配置(j), "&")
                        If 配置分解字符.Length = 3 Then
                            If shengji(1, i) = 配置分解字符(1) Then
                                shengji(4, i) = 配置分解字符(2) '文件版本号
                                If shengji(3, i) = shengji(4, i) Then
                                    shengji(5, i) = "0" '不需要升级 初始val为1，表示升级，如果本地已经有了并且版本号一致，则清除
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ' The handle check avoids invoking on a form that was closed or never shown.
            If Me.IsHandleCreated Then Me.Invoke(改变状态, "连接服务器出错，可能网络不通或服务器异常。请择日再试。")
            Exit Sub
        End Try
        下载文件()
    End Sub
    Public Sub 下载文件()
        Try
            ' Sets only the maximum to the number of data rows, because a value of 0 is ignored.
            Me.Invoke(改变进度条, shengji.GetLength(1) - 1, 0)
            For i = 升级续传 To shengji.GetLength(1) - 1
                Me.Invoke(改变状态, "正在验证下载 " & shengji(1, i))
                If shengji(5, i) = "1" Then
                    ' Recorded before the download, so a failure during row `i` makes the next run
                    ' start again at `i`.
                    My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\update\断点续传.wb", i, False)
                    ' For a folder like `\abc\`, the first and last characters are dropped, giving
                    ' the server path `0个人版发布/abc/<name>`.
                    If Mid(shengji(2, i), 1, 1) = "\" Then  '服务器根目录下的目录
                        If Not 下载文件(My.Settings.升级服务器 & "0个人版发布/" & Mid(shengji(2, i), 2, Len(shengji(2, i)) - 2) & "/" & shengji(1, i), Application.StartupPath & "\update\" & i & ".wb") Then
                            Me.Invoke(改变状态, "下载" & shengji(1, i) & "出错。请联系客服service@update.example")
                            Exit Sub
                        End If
                    Else
                        If Not 下载文件(My.Settings.升级服务器 & "0个人版发布/" & shengji(1, i), Application.StartupPath & "\update\" & i & ".wb") Then
                            Me.Invoke(改变状态, "下载" & shengji(1, i) & "出错。请联系客服service@update.example")
                            Exit Sub
                        End If
                    End If
                    ' Progress only advances on rows that were actually downloaded.
                    Me.Invoke(改变进度条, 0, i)
                End If
            Next
            Me.Invoke(改变状态, "文件全部下载完毕")
        Catch ex As Exception
            If Me.IsHandleCreated Then Me.Invoke(改变状态, "文件下载出错，可能服务器繁忙。")
            Exit Sub
        End Try
        复制文件()
    End Sub

    Public Sub 复制文件()
        Try
            For i = 1 To shengji.GetLength(1) - 1
                If shengji(5, i) = "1" Then
                    Me.Invoke(改变状态, "正在验证并复制" & shengji(1, i))
                    Me.Invoke(改变进度条, 0, i)
                    ' The first character selects the target. `\abc\` is relative to the startup
                    ' folder, `mr\abc` becomes `\abc` plus a separator, and anything else is used
                    ' as a full path. For the first and last cases, the folder must end with a
                    ' backslash, since the name is appended directly.
                    Dim leixing As String = Mid(shengji(2, i), 1, 1)
                    '\abc    mr\abc   其他带盘符的
                    If leixing = "\" Then
                        If Not System.IO.Directory.Exists(Application.StartupPath & shengji(2, i)) Then System.IO.Directory.CreateDirectory(Application.StartupPath & shengji(2, i))
                        ' Overwrites an existing file, which throws if that file is locked by a
                        ' running program.
                        System.IO.File.Copy(Application.StartupPath & "\update\" & i & ".wb", Application.StartupPath & shengji(2, i) & shengji(1, i), True)
                    ElseIf leixing = "m" Then
                        If Not System.IO.Directory.Exists(Application.StartupPath & Mid(shengji(2, i), 3)) Then System.IO.Directory.CreateDirectory(Application.StartupPath & Mid(shengji(2, i), 3))
                        System.IO.File.Copy(Application.StartupPath & "\update\" & i & ".wb", Application.StartupPath & Mid(shengji(2, i), 3) & "\" & shengji(1, i), True)
                    Else
                        If Not System.IO.Directory.Exists(shengji(2, i)) Then System.IO.Directory.CreateDirectory(shengji(2, i))
                        System.IO.File.Copy(Application.StartupPath & "\update\" & i & ".wb", shengji(2, i) & shengji(1, i), True)
                    End If
                End If
            Next
            ' Temporary downloads are removed only after every copy succeeded, so a failed copy
            ' leaves them for a retry.
            For i = 1 To shengji.GetLength(1) - 1
                If System.IO.File.Exists(Application.StartupPath & "\update\" & i & ".wb") Then
                    System.IO.File.Delete(Application.StartupPath & "\update\" & i & ".wb")
                End If
            Next
            ' Clearing the marker and then promoting `fwq.wb` to `配置.wb` makes the next run
            ' compare against the versions just installed.
            System.IO.File.Delete(Application.StartupPath & "\update\断点续传.wb")
            System.IO.File.Copy(Application.StartupPath & "\update\fwq.wb", Application.StartupPath & "\update\配置.wb", True)
            System.IO.File.Delete(Application.StartupPath & "\update\fwq.wb")
            Me.Invoke(改变进度条, 0, shengji.GetLength(1) - 1)
            Me.Invoke(改变状态, "升级完毕")
        Catch ex As Exception
            If Me.IsHandleCreated Then Me.Invoke(改变状态, "覆盖文件出错，可能您的启明模考程序正在运行，请关闭后再运行本程序，或者关机再试。")
        End Try
  
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim 本地配置 As String = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\update\配置.wb")
            ' Shows the first four characters of the local config as the current version. A
            ' missing file is ignored, and the thread still starts.
            Me.Text = "您现有的版本：" & Mid(本地配置, 1, 4)
        Catch ex As Exception

        End Try
        升级线程.Start()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Appends one line in the same `folder&name&version` format that `升级` parses.
        TextBox1.Text &= vbNewLine & TextBox2.Text & "&" & TextBox3.Text & "&" & TextBox4.Text
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Writes to a relative path, so the file lands in the current directory, not under
        ' `update`.
        My.Computer.FileSystem.WriteAllText("配置.wb", TextBox1.Text, False)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim 文件夹 As New System.IO.DirectoryInfo(TextBox3.Text)
        ' Adds one line per file in the folder named by `TextBox3`, using `TextBox2` as the folder
        ' field and `TextBox4` as the version.
        For Each 文件 As System.IO.FileInfo In 文件夹.GetFiles
            TextBox1.Text &= vbNewLine & TextBox2.Text & "&" & 文件.Name & "&" & TextBox4.Text
        Next
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Downloads a fixed address to a fixed local path, and the Boolean result is ignored.
        Dim da As String = "https://download.example/share.php?method=Share.download&fname=setup.zip"
        下载文件(da, "d:\anzhuang.c")
    End Sub
End Class
