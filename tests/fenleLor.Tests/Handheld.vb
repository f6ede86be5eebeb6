
''' <summary>
''' Runs fenleLor on a thread of its own through its Main, as the device starts it, and drives its
''' windows as a user does: menu items and buttons clicked, text typed into a box and Enter pressed,
''' dialogs answered from inside their loops.
''' </summary>
Public NotInheritable Class Handheld
    Implements IDisposable

    Public Const Folder As String = "/program files/fenleLor"
    Public Const Database As String = Folder & "/cwmsmb.sdf"
    Public Const Log As String = Folder & "/cwmslog.txt"
    Private Const Wait As Integer = 30
    ''' <summary>The account most tests sign in with: account, name, password.</summary>
    Public Shared ReadOnly Clerk() As String = {"U001", "王小明", "1234"}

    Private ReadOnly ui As Thread
    ''' <summary>What a step posted to the program threw: Mono keeps it from showing.</summary>
    Private failure As Exception
    ''' <summary>Windows left by an earlier run, which this one leaves alone.</summary>
    Private earlier As List(Of Form)

    ''' <summary>Makes the device folder with its other spellings, and empties it.</summary>
    Public Shared Sub ClearDevice()
        Directory.CreateDirectory(Folder)
        Directory.CreateDirectory("/Program Files")
        Shell("ln -sfn fenleLor ""/program files/fenlelor""")
        Shell("ln -sfn """ & Folder & """ ""/Program Files/fenleLor""")
        For Each f As String In Directory.GetFiles(Folder)
            File.Delete(f)
        Next
    End Sub

    ''' <summary>A local database as the settings screen leaves it on first use, with these accounts (account, name, password).</summary>
    Public Shared Sub PrepareDevice(ByVal ParamArray accounts()() As String)
        ClearDevice()
        fenleLor.DataModule.CreateU50()
        Local("update U50 set U50_00='A',U50_00A='1',U50_03=getdate()")
        Local("create table U51 (U51_00 nvarchar(1),U51_00A nvarchar(1),U51_01 nvarchar(8),U51_02 nvarchar(10),U51_03 nvarchar(12),U51_12 nvarchar(8))")
        For Each a() As String In accounts
            Local("insert U51 values('1','1',@p0,@p1,@p2,@p3)", a(0), a(1), fenleLor.DataModule.kmConvertPwd(a(2)), a(0) & "2")
        Next
    End Sub

    Private Shared Sub Shell(ByVal command As String)
        Using p As Process = Process.Start(New ProcessStartInfo("/bin/sh", "-c '" & command & "'") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Runs a statement on the handheld's database.</summary>
    Public Shared Sub Local(ByVal sql As String, ByVal ParamArray values() As String)
        Run(fenleLor.DataModule.ConnectStringCe(), sql, values)
    End Sub

    ''' <summary>The rows of a query on the handheld's database, as Query gives them.</summary>
    Public Shared Function LocalRows(ByVal sql As String) As String
        Return Query(fenleLor.DataModule.ConnectStringCe(), sql)
    End Function

    Public Shared Sub Run(ByVal connectionString As String, ByVal sql As String, ByVal ParamArray values() As String)
        Using cn As New SqlCeConnection(connectionString)
            cn.Open()
            Using cmd As New SqlCeCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.Add("@p" & i, SqlDbType.NVarChar).Value = values(i)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A query's rows, their columns joined with " " and the rows with ",".</summary>
    Public Shared Function Query(ByVal connectionString As String, ByVal sql As String) As String
        Dim rows As New List(Of String)
        Using cn As New SqlCeConnection(connectionString)
            cn.Open()
            Using reader As SqlCeDataReader = New SqlCeCommand(sql, cn).ExecuteReader()
                While reader.Read()
                    Dim fields As New List(Of String)
                    For i As Integer = 0 To reader.FieldCount - 1
                        fields.Add(Convert.ToString(reader(i), Globalization.CultureInfo.InvariantCulture))
                    Next
                    rows.Add(String.Join(" ", fields))
                End While
            End Using
        End Using
        Return String.Join(",", rows)
    End Function

    Public Sub New()
        ui = New Thread(Sub()
                            earlier = Application.OpenForms.Cast(Of Form)().ToList()
                            fenleLor.Form1.Main()
                        End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
    End Sub

    ''' <summary>True once the program's thread has ended, as it does when its main window closes.</summary>
    Public Function Ended() As Boolean
        Return ui.Join(TimeSpan.FromSeconds(Wait))
    End Function

    Private Function OpenForms() As List(Of Form)
        Do
            Try
                If earlier Is Nothing Then Continue Do
                Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso Loaded(f) AndAlso Not f.IsDisposed AndAlso Not earlier.Contains(f)).ToList()
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    ''' <summary>Mono's own mark that the window's Load has run to its end.</summary>
    Private Shared Function Loaded(ByVal form As Form) As Boolean
        Return CBool(GetType(Form).GetField("is_loaded", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form))
    End Function

    ''' <summary>Waits for the last shown window of that type.</summary>
    Public Function WaitFor(Of T As Form)() As T
        Return CType(WaitFor(GetType(T).Name), T)
    End Function

    Private Function WaitFor(ByVal typeName As String) As Form
        Dim limit As Date = Now.AddSeconds(Wait)
        Do
            Dim found As Form = OpenForms().LastOrDefault(Function(f) f.GetType().Name = typeName)
            If found IsNot Nothing Then
                Sync(found)
                Return found
            End If
            If failure IsNot Nothing Then Throw New InvalidOperationException("the program failed", failure)
            If Now > limit Then Throw New TimeoutException(typeName & " did not open; open: " & String.Join(", ", OpenForms().Select(Function(f) f.GetType().Name)))
            Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>Waits until the window has closed and what it was opened from has gone on to its end or its next dialog.</summary>
    Public Sub WaitClosed(ByVal form As Form)
        Dim limit As Date = Now.AddSeconds(Wait)
        While OpenForms().Contains(form) OrElse form.Modal
            If Now > limit Then Throw New TimeoutException(form.GetType().Name & " did not close")
            Thread.Sleep(50)
        End While
        Dim other As Form = OpenForms().LastOrDefault()
        If other IsNot Nothing Then Sync(other)
    End Sub

    ''' <summary>Returns once the program has done what was asked of it before, or waits in a dialog.</summary>
    Public Sub Sync(ByVal target As Control)
        While Not Read(target, AddressOf Idle)
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' True when the program's thread takes this request from a message loop rather than from the
    ''' middle of one of the program's own steps (Mono's X11 driver can pump messages there).
    ''' </summary>
    Private Shared Function Idle() As Boolean
        For Each frame As StackFrame In New StackTrace().GetFrames()
            Dim method As MethodBase = frame.GetMethod()
            If method.Name = "RunLoop" AndAlso method.DeclaringType Is GetType(Application) Then Return True
            If method.DeclaringType IsNot Nothing AndAlso method.DeclaringType.Assembly Is GetType(fenleLor.Form1).Assembly Then Return False
        Next
        Return True
    End Function

    ''' <summary>Runs a step on the program's thread and returns at once: a step that opens a dialog waits there for its answer.</summary>
    Public Sub Post(ByVal target As Control, ByVal action As Action)
        target.BeginInvoke(New Action(Sub()
                                          Try
                                              action()
                                          Catch ex As Exception
                                              failure = ex
                                          End Try
                                      End Sub))
    End Sub

    ''' <summary>Reads something off a window on the program's thread.</summary>
    Public Function Read(Of R)(ByVal target As Control, ByVal reading As Func(Of R)) As R
        Return CType(target.Invoke(reading), R)
    End Function

    Public Sub Click(ByVal item As MenuItem, ByVal form As Form)
        Post(form, AddressOf item.PerformClick)
    End Sub

    Public Sub Click(ByVal button As Control)
        Post(button, Sub() Raise(button, "OnClick", EventArgs.Empty))
    End Sub

    ''' <summary>Types the text into the box and presses Enter, as the scanner does.</summary>
    Public Sub Scan(ByVal box As TextBox, ByVal text As String)
        Post(box, Sub()
                      box.Focus()
                      box.Text = text
                      Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                  End Sub)
    End Sub

    ''' <summary>Taps a row of a grid at the column.</summary>
    Public Sub Tap(ByVal grid As DataGrid, ByVal row As Integer, ByVal column As Integer)
        Post(grid, Sub()
                       grid.CurrentCell = New DataGridCell(row, column)
                       Raise(grid, "OnClick", EventArgs.Empty)
                   End Sub)
    End Sub

    Private Shared Sub Raise(ByVal control As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, New Object() {e})
    End Sub

    ''' <summary>Waits for a message box, presses its button and returns what it said.</summary>
    Public Function Message() As String
        Dim box As Form = WaitFor("MessageBoxForm")
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box))
        Dim buttons() As Button = CType(box.GetType().GetField("buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box), Button())
        Post(box, AddressOf buttons(0).PerformClick)
        WaitClosed(box)
        Return text
    End Function

    ''' <summary>Answers the confirmation dialog with its confirm button (Button2) or the other one, and returns its two lines.</summary>
    Public Function Confirm(ByVal yes As Boolean) As String
        Dim dialog As fenleLor.request = WaitFor(Of fenleLor.request)()
        Dim text As String = Read(dialog, Function() (dialog.Msg2.Text & " " & dialog.Msg.Text).Trim)
        Click(If(yes, dialog.Button2, dialog.Button1))
        WaitClosed(dialog)
        Return text
    End Function

    ''' <summary>Signs in through the login window and returns the main menu.</summary>
    Public Function SignIn(ByVal account As String, ByVal password As String) As fenleLor.Form1
        Dim login As fenleLor.login = WaitFor(Of fenleLor.login)()
        Post(login, Sub() login.TextBox1.Text = account)
        Scan(login.TextBox2, password)
        WaitClosed(login)
        Return WaitFor(Of fenleLor.Form1)()
    End Function

    ''' <summary>Signs in as the clerk and opens a work window from the main menu's button.</summary>
    Public Function Open(Of T As Form)(ByVal button As Func(Of fenleLor.Form1, Button)) As T
        Dim menu As fenleLor.Form1 = SignIn(Clerk(0), Clerk(2))
        Click(button(menu))
        Return WaitFor(Of T)()
    End Function

    ''' <summary>A grid's rows, each as the values of the named columns joined with " ", the rows with ",".</summary>
    Public Function Rows(ByVal grid As DataGrid, ByVal ParamArray columns() As String) As String
        Return Read(grid, Function() String.Join(",", CType(grid.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", columns.Select(Function(c) r(c).ToString())))))
    End Function

    ''' <summary>In the pick list now open: searches with no filter, ticks the rows and confirms.</summary>
    Public Sub Pick(ByVal ParamArray rows() As Integer)
        Dim list As fenleLor.openwin = WaitFor(Of fenleLor.openwin)()
        Click(list.btnQry)
        For Each row As Integer In rows
            Tap(list.Grid1, row, 1)
        Next
        Click(list.btnY, list)
        WaitClosed(list)
    End Sub

    ''' <summary>Closes the pick list now open with its cancel item.</summary>
    Public Sub CancelPick()
        Dim list As fenleLor.openwin = WaitFor(Of fenleLor.openwin)()
        Click(list.btnN, list)
        WaitClosed(list)
    End Sub

    ''' <summary>Closes the program's windows, the last opened first, until its thread ends.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim limit As Date = Now.AddSeconds(Wait)
        While ui.IsAlive AndAlso Now < limit
            Dim last As Form = OpenForms().LastOrDefault()
            If last IsNot Nothing Then Post(last, AddressOf last.Close)
            ui.Join(500)
        End While
        If ui.IsAlive Then Throw New TimeoutException("the program did not end")
    End Sub
End Class
