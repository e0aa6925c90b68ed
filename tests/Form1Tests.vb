' Drives the real Form1 as the program does: Show() starts the upgrade thread, Application.DoEvents until Label1 holds its final message.
' The update server is a folder the test writes, the setting 升级服务器 pointed at its file:/// URI.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Copied files and the sub folder are expected under this directory, so Dispose removes them
    ''' from here.
    ''' </summary>
    Private ReadOnly 程序目录 As String = Application.StartupPath
    Private ReadOnly 升级目录 As String = Path.Combine(Application.StartupPath, "update")
    Private ReadOnly 服务器 As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly 窗体 As New List(Of Form1)
    ''' <summary>
    ''' The settings object is found by type name through reflection. Changes go to its shared
    ''' Default instance, so each test's server address stays in place until the next constructor
    ''' resets it.
    ''' </summary>
    Private ReadOnly 设置 As System.Configuration.ApplicationSettingsBase = GetType(Form1).Assembly.GetType("在线升级.My.MySettings").GetProperty("Default").GetValue(Nothing)

    Public Sub New()
        ' Cleaning before each test removes leftovers from an aborted earlier run, along with
        ' forms and files from earlier tests.
        Dispose()
        设置("升级服务器") = New Uri(服务器 & "/").AbsoluteUri
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In 窗体
            f.Close()
        Next
        If Directory.Exists(升级目录) Then Directory.Delete(升级目录, True)
        If Directory.Exists(Path.Combine(程序目录, "sub")) Then Directory.Delete(Path.Combine(程序目录, "sub"), True)
        ' File.Delete does not throw for a missing file, so these names need no existence check.
        For Each 文件 In {"a.txt", "b.txt", "same.txt"}
            File.Delete(Path.Combine(程序目录, 文件))
        Next
        If Directory.Exists(服务器) Then Directory.Delete(服务器, True)
    End Sub

    Private Sub 放到服务器(文件 As String, 内容 As String)
        ' Creates nested folders such as 0个人版发布/sub before the file is written.
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(服务器, 文件)))
        File.WriteAllText(Path.Combine(服务器, 文件), 内容)
    End Sub

    Private Sub 放到升级目录(文件 As String, 内容 As String)
        Directory.CreateDirectory(升级目录)
        File.WriteAllText(Path.Combine(升级目录, 文件), 内容)
    End Sub

    Private Function 运行(最后消息 As String) As Form1
        Dim f As New Form1
        窗体.Add(f)
        f.Show()
        Dim 计时 = Diagnostics.Stopwatch.StartNew()
        ' Pumping messages lets the form repaint Label1 while the upgrade runs. After 30 seconds
        ' the loop stops, and the assert then reports the last text it saw.
        While f.Controls("Label1").Text <> 最后消息 AndAlso 计时.Elapsed.TotalSeconds < 30
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.Equal(最后消息, f.Controls("Label1").Text)
        Return f
    End Function

    <Fact>
    Public Sub 升级下载改变的文件并放到各自位置()
        ' The trailing separator is needed because the list line joins this directory directly to
        ' c.txt.
        Dim 绝对目录 = 服务器 & "-abs" & Path.DirectorySeparatorChar
        ' The number after the second & is compared with the installed 配置.wb. For example,
        ' same.txt stays at 1, so it must not be copied, while a.txt rises from 1 to 2.
        Dim 列表 = "2.01" & vbCrLf & "mr&a.txt&2" & vbCrLf & "mr\sub&d.txt&2" & vbCrLf & "\sub\&b.txt&2" & vbCrLf & 绝对目录 & "&c.txt&2" & vbCrLf & "mr&same.txt&1"
        放到服务器("grbsj.wb", 列表)
        放到服务器("0个人版发布/a.txt", "A")
        放到服务器("0个人版发布/sub/b.txt", "B")
        放到服务器("0个人版发布/c.txt", "C")
        放到服务器("0个人版发布/d.txt", "D")
        放到升级目录("配置.wb", "1.00" & vbCrLf & "mr&same.txt&1" & vbCrLf & "mr&a.txt&1")
        Try
            Dim f = 运行("升级完毕")
            Dim 进度 = CType(f.Controls("ProgressBar1"), ProgressBar)
            Assert.Equal(进度.Maximum, 进度.Value)
            Assert.Equal("A", File.ReadAllText(Path.Combine(程序目录, "a.txt")))
            Assert.Equal("B", File.ReadAllText(Path.Combine(程序目录, "sub", "b.txt")))
            Assert.Equal("C", File.ReadAllText(绝对目录 & "c.txt"))
            Assert.Equal("D", File.ReadAllText(Path.Combine(程序目录, "sub", "d.txt")))
            Assert.False(File.Exists(Path.Combine(程序目录, "same.txt")))
            ' On success the server list becomes the new 配置.wb, and no downloaded copies stay in
            ' the update folder.
            Assert.Equal(列表, File.ReadAllText(Path.Combine(升级目录, "配置.wb")))
            Assert.Equal({"配置.wb"}, Directory.GetFiles(升级目录).Select(Function(x) Path.GetFileName(x)))
        Finally
            ' This folder lies outside the paths Dispose cleans.
            If Directory.Exists(绝对目录) Then Directory.Delete(绝对目录, True)
        End Try
    End Sub

    <Fact>
    Public Sub 续传从断点起下载并复制全部()
        ' The breakpoint file holds 2, and a.txt exists only as 1.wb, not on the server. The a.txt
        ' content therefore proves the download resumed at the second item.
        Dim 列表 = "2.01" & vbCrLf & "mr&a.txt&2" & vbCrLf & "mr&b.txt&2"
        放到升级目录("fwq.wb", 列表)
        放到升级目录("断点续传.wb", "2")
        放到升级目录("1.wb", "A earlier")
        放到服务器("0个人版发布/b.txt", "B")
        运行("升级完毕")
        Assert.Equal("A earlier", File.ReadAllText(Path.Combine(程序目录, "a.txt")))
        Assert.Equal("B", File.ReadAllText(Path.Combine(程序目录, "b.txt")))
        Assert.Equal(列表, File.ReadAllText(Path.Combine(升级目录, "配置.wb")))
    End Sub

    <Fact>
    Public Sub 标题显示已装版本()
        放到升级目录("配置.wb", "3.07" & vbCrLf & "mr&a.txt&1")
        ' No list exists on the server, yet the title already shows the installed version.
        Dim f = 运行("下载配置文件出错，可能网络不通或服务器暂停，请改日再试")
        Assert.Equal("您现有的版本：3.07", f.Text)
    End Sub

    <Fact>
    Public Sub 出错时停止升级并说明原因()
        运行("下载配置文件出错，可能网络不通或服务器暂停，请改日再试")

        放到服务器("grbsj.wb", "2.01" & vbCrLf & "mr&a.txt")
        运行("抱歉，服务器数据已被破坏，已经停止升级，请改日再试。")

        放到服务器("grbsj.wb", "2.01" & vbCrLf & "mr&a.txt&2")
        运行("下载a.txt出错。请联系客服service@update.example")
        Assert.False(File.Exists(Path.Combine(程序目录, "a.txt")))
    End Sub

    <Fact>
    Public Sub 升级中关窗则停止而不崩溃()
        ' Port 0 picks a free port. The listener never accepts, so the form's request hangs once
        ' it connects.
        Dim 监听 As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        监听.Start()
        设置("升级服务器") = "http://127.0.0.1:" & CType(监听.LocalEndpoint, Net.IPEndPoint).Port & "/"
        Dim f As New Form1
        f.Show()
        Dim 计时 = Diagnostics.Stopwatch.StartNew()
        ' Pending turns true once the form has connected, which means the upgrade is in progress.
        While Not 监听.Pending() AndAlso 计时.Elapsed.TotalSeconds < 30
            Application.DoEvents()
        End While
        f.Close()
        监听.Stop()
        ' The private thread is read by reflection; Join must finish within 30 seconds after
        ' Close.
        Dim 线程 = CType(GetType(Form1).GetField("升级线程", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Threading.Thread)
        Assert.True(线程.Join(30000))
    End Sub

    <Fact>
    Public Sub 列表生成器添加并保存()
        Dim f = 运行("下载配置文件出错，可能网络不通或服务器暂停，请改日再试")
        放到服务器("批量/x.txt", "X")
        放到服务器("批量/y.txt", "Y")
        Dim 列表框 = f.Controls("TextBox1")
        列表框.Text = "2.01"
        f.Controls("TextBox2").Text = "\sub\"
        f.Controls("TextBox3").Text = "one.txt"
        f.Controls("TextBox4").Text = "3"
        ' Button1 appends one dir&file&number line built from TextBox2 to TextBox4.
        CType(f.Controls("Button1"), Button).PerformClick()
        Assert.Equal("2.01" & vbCrLf & "\sub\&one.txt&3", 列表框.Text)

        列表框.Text = "2.01"
        f.Controls("TextBox3").Text = Path.Combine(服务器, "批量")
        ' Button3 adds one line per file in the folder. Line order is not fixed, so the rows are
        ' sorted before comparing.
        CType(f.Controls("Button3"), Button).PerformClick()
        Dim 行 = 列表框.Text.Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal({"2.01", "\sub\&x.txt&3", "\sub\&y.txt&3"}, {行(0)}.Concat(行.Skip(1).OrderBy(Function(x) x)))

        Dim 原目录 = Environment.CurrentDirectory
        ' Button2 writes 配置.wb relative to the current directory, so the test points it at the
        ' server folder and restores it afterwards.
        Environment.CurrentDirectory = 服务器
        Try
            CType(f.Controls("Button2"), Button).PerformClick()
        Finally
            Environment.CurrentDirectory = 原目录
        End Try
        Assert.Equal(列表框.Text, File.ReadAllText(Path.Combine(服务器, "配置.wb")))
    End Sub
End Class
