Imports System.Reflection
Imports System.Threading
Imports DotRas

' One client window at a time: the tests share the UI thread, the account and the phone book.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the client's Form1 on one UI thread with its own message loop, as the program does, and
''' closes each message box the client opens, keeping its text. Each test starts a new Form1.
''' </summary>
Public Class Ui
    Implements IDisposable

    Private Shared uiThread As Thread
    Private Shared marshal As Control
    Public Shared ReadOnly Boxes As New List(Of String)
    Public Form As SybeTor.Form1
    ''' <summary>The services' account line for this machine, when the test set the account.</summary>
    Public AccountLine As String

    ''' <summary>Started from the first instance, not from a type initializer, which the UI thread would wait for.</summary>
    Private Shared Sub StartUiThread()
        If uiThread IsNot Nothing Then Return
        Dim ready As New ManualResetEvent(False)
        uiThread = New Thread(Sub()
                                  marshal = New Control()
                                  marshal.CreateControl()
                                  Dim closer As New System.Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
                                  AddHandler closer.Tick, AddressOf CloseBoxes
                                  ready.Set()
                                  Application.Run()
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>Starts Form1 as the program does; the account is set first when subscription is given.</summary>
    Public Sub New(Optional subscription As String = Nothing, Optional expiry As String = Nothing)
        StartUiThread()
        Boxes.Clear()
        If Mac = "" Then Run(Sub() Call New SybeTor.Form1().GetMACAddress())
        If subscription IsNot Nothing Then AccountLine = Account(Mac(), subscription, If(expiry, Date.Today.AddDays(7).ToString("yyyy-MM-dd")))
        Run(Sub()
                Form = New SybeTor.Form1()
                Form.Show()
            End Sub)
    End Sub

    Private Shared Sub CloseBoxes(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                SyncLock Boxes
                    Boxes.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                End SyncLock
                f.Close()
            End If
        Next
    End Sub

    Public Shared Sub Run(action As Action)
        marshal.Invoke(action)
    End Sub

    Public Shared Function [Get](Of T)(f As Func(Of T)) As T
        Return CType(marshal.Invoke(f), T)
    End Function

    Public Shared Function WaitFor(condition As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(ms)
        Do
            If [Get](condition) Then Return True
            Thread.Sleep(50)
        Loop While Date.Now < until
        Return False
    End Function

    ''' <summary>Raises a control's or component's event through its own protected On method.</summary>
    Public Shared Sub Raise(target As Object, onMethod As String, args As EventArgs)
        Run(Sub() target.GetType().GetMethod(onMethod, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public, Nothing, {args.GetType()}, Nothing).Invoke(target, {args}))
    End Sub

    Public Shared Sub Click(target As Object)
        Raise(target, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Calls one of Form1's own methods, public or private.</summary>
    Public Function CallForm(name As String, ParamArray args As Object()) As Object
        Return [Get](Function() GetType(SybeTor.Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Form, args))
    End Function

    Public Shared Function Res(name As String) As String
        Return New Resources.ResourceManager("Resources", GetType(SybeTor.Form1).Assembly).GetString(name)
    End Function

    Public Shared Function HasBox(text As String) As Boolean
        SyncLock Boxes
            Return Boxes.Any(Function(b) b.Contains(text))
        End SyncLock
    End Function

    ''' <summary>A call to the services stand-in (its test-only switches answer on any host name).</summary>
    Public Shared Function Service(path As String) As String
        Return New Net.WebClient().DownloadString("http://127.0.0.1" & path)
    End Function

    Public Shared Function Account(mac As String, subscription As String, expiry As String) As String
        Return Service("/test/account?macaddress=" & mac & "&subscription=" & subscription & "&expiry=" & expiry)
    End Function

    Public Shared Sub Down(host As String, isDown As Boolean)
        Service("/test/down?host=" & host & "&down=" & If(isDown, "1", "0"))
    End Sub

    ''' <summary>The client's saved MAC (My.Settings.macAddress), the account's key at the services.</summary>
    Public Shared Property Mac As String
        Get
            Return CStr(Settings.macAddress)
        End Get
        Set(value As String)
            Settings.macAddress = value
        End Set
    End Property

    Private Shared ReadOnly Property Settings As Object
        Get
            Return GetType(SybeTor.Form1).Assembly.GetType("My.MySettings").GetProperty("Default").GetValue(Nothing)
        End Get
    End Property

    ''' <summary>The address the phone book holds for an entry.</summary>
    Public Shared Function EntryAddress(name As String) As String
        Dim book As New RasPhoneBook()
        book.Open(True)
        Dim list = CType(book.Entries.GetType().GetField("list", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(book.Entries), List(Of RasEntry))
        Return list.Where(Function(e) e.Name = name).Select(Function(e) e.PhoneNumber).FirstOrDefault()
    End Function

    Public Shared Sub HangUpAll()
        For Each c As RasConnection In RasConnection.GetActiveConnections()
            c.HangUp()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        HangUpAll()
        Run(Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f IsNot marshal Then f.Dispose()
                Next
            End Sub)
    End Sub
End Class
