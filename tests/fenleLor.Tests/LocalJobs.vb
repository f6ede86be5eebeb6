<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The jobs that need only the handheld's own database: sign in, settings, log, initialise, leave, pick list.</summary>
Public Class LocalJobs
    ''' <summary>
    ''' An unknown account is reported as an account error even though 1234 is the right password; a
    ''' known account with 9999 gets the password message instead.
    ''' </summary>
    <Fact>
    Public Sub SignInChecksAccountThenPassword()
        Handheld.PrepareDevice(Handheld.Clerk)
        Using app As New Handheld
            Dim login As fenleLor.login = app.WaitFor(Of fenleLor.login)()
            app.Post(login, Sub() login.TextBox1.Text = "NOBODY")
            app.Scan(login.TextBox2, "1234")
            Assert.Equal("帳號輸入錯誤!!", app.Message())
            app.Post(login, Sub() login.TextBox1.Text = "U001")
            app.Scan(login.TextBox2, "9999")
            Assert.Equal("密碼輸入錯誤!!", app.Message())

            Dim menu As fenleLor.Form1 = app.SignIn("U001", "1234")
            ' The five texts are joined with spaces: window title, company, branch, then both user
            ' ID boxes, so the line reads "使用者：王小明", "A", "1", "U001", "U0012".
            Assert.Equal("使用者：王小明 A 1 U001 U0012", app.Read(menu, Function() String.Join(" ", menu.Text, menu.Inc.Text, menu.U50_00A.Text, menu.UserID.Text, menu.UserID2.Text)))
        End Using
    End Sub

    <Fact>
    Public Sub FirstUseOpensSettingsThatAreSavedAndShownAgain()
        Handheld.ClearDevice()
        Using app As New Handheld
            Dim settings As fenleLor.KMU700 = app.WaitFor(Of fenleLor.KMU700)()
            ' A cleared device has no database, so the program creates the file before the
            ' settings screen appears.
            Assert.True(File.Exists(Handheld.Database))
            ' On a fresh database the screen starts with database name cmartdat and the log switch
            ' ticked.
            Assert.Equal("cmartdat True", app.Read(settings, Function() settings.U50_02.Text & " " & settings.U50_06.Checked))
            app.Post(settings, Sub()
                                   ' ServerJobs uses this same address to leave the server
                                   ' unreachable; here it is only saved and read back, never
                                   ' contacted.
                                   settings.U50_01.Text = "127.0.0.1,1"
                                   settings.U50_02.Text = "shopdb"
                                   settings.U50_06.Checked = False
                               End Sub)
            app.Click(settings.btnSave, settings)
            Assert.Equal("存檔完成!!", app.Message())
            app.Click(settings.btnExit, settings)
            app.WaitClosed(settings)

            Dim login As fenleLor.login = app.WaitFor(Of fenleLor.login)()
            ' The settings are saved but there are no accounts yet, so the sign-in screen asks for
            ' an account update first.
            Assert.Equal("* 初次使用系統請先更新帳號資料", app.Read(login, Function() login.msg1.Text))
            app.Click(login.MenuItem1, login)
            Dim again As fenleLor.KMU700 = app.WaitFor(Of fenleLor.KMU700)()
            ' Reopening settings from the sign-in menu shows the three saved values instead of the
            ' defaults, so the save reached the database.
            Assert.Equal("127.0.0.1,1 shopdb False", app.Read(again, Function() again.U50_01.Text & " " & again.U50_02.Text & " " & again.U50_06.Checked))
        End Using
    End Sub

    <Fact>
    Public Sub LogIsWrittenWhileSwitchedOnShownAndClearedAfterConfirming()
        Handheld.PrepareDevice(Handheld.Clerk)
        Using app As New Handheld
            Dim menu As fenleLor.Form1 = app.SignIn("U001", "1234")
            app.Click(menu.MenuItem1, menu)
            Dim settings As fenleLor.KMU700 = app.WaitFor(Of fenleLor.KMU700)()
            app.Click(settings.OpenLog, settings)
            Dim viewer As fenleLor.cmartlog = app.WaitFor(Of fenleLor.cmartlog)()
            ' The sign-in earlier in this test already wrote a line naming the user, and the
            ' viewer shows it.
            Assert.Contains("王小明 登入系統", app.Read(viewer, Function() viewer.LogText.Text))
            app.Click(viewer.btnExit, viewer)
            app.WaitClosed(viewer)

            app.Click(settings.ClearLog, settings)
            ' Declining the confirmation leaves the log file as it was.
            Assert.Equal("確定要清除記錄檔?", app.Confirm(False))
            Assert.Contains("登入系統", File.ReadAllText(Handheld.Log))
            app.Click(settings.ClearLog, settings)
            app.Confirm(True)
            Assert.Equal("清除記錄檔完成!!", app.Message())
            ' After confirming, the file still exists but holds nothing.
            Assert.Equal("", File.ReadAllText(Handheld.Log))
        End Using

        ' The first Handheld is disposed before the database is changed directly. With U50_06 set
        ' to N, a new sign-in writes nothing, so the log emptied above stays empty.
        Handheld.Local("update U50 set U50_06='N'")
        Using app As New Handheld
            app.SignIn("U001", "1234")
            Assert.Equal("", File.ReadAllText(Handheld.Log))
        End Using
    End Sub

    <Fact>
    Public Sub InitialiseDeletesTheDatabaseAfterConfirmingAndSignsInAgain()
        Handheld.PrepareDevice(Handheld.Clerk)
        Using app As New Handheld
            Dim menu As fenleLor.Form1 = app.SignIn("U001", "1234")
            app.Click(menu.MenuItem3, menu)
            Assert.Equal("確定要初始資料庫?(資料庫將會完全清空)", app.Confirm(False))
            ' Declining keeps the one account that PrepareDevice put in U51.
            Assert.Equal("1", Handheld.LocalRows("select count(*) from U51"))

            app.Click(menu.MenuItem3, menu)
            app.Confirm(True)
            Assert.Equal("初始資料庫完成!!", app.Message())
            ' After initialising, the program opens the settings screen again, as on first use.
            Dim settings As fenleLor.KMU700 = app.WaitFor(Of fenleLor.KMU700)()
            app.Click(settings.btnExit, settings)
            Dim login As fenleLor.login = app.WaitFor(Of fenleLor.login)()
            app.Post(login, Sub() login.TextBox1.Text = "U001")
            app.Scan(login.TextBox2, "1234")
            ' The account table was emptied, so U001 with its correct password is now an unknown
            ' account.
            Assert.Equal("帳號輸入錯誤!!", app.Message())
        End Using
    End Sub

    <Fact>
    Public Sub LeaveClosesTheProgramFromTheMenuAndFromLogin()
        Handheld.PrepareDevice(Handheld.Clerk)
        Using app As New Handheld
            Dim menu As fenleLor.Form1 = app.SignIn("U001", "1234")
            app.Click(menu.BtnExit, menu)
            Assert.True(app.Ended())
        End Using
        ' A second Handheld starts a new run at the sign-in screen, so the two ways out are tested
        ' separately.
        Using app As New Handheld
            Dim login As fenleLor.login = app.WaitFor(Of fenleLor.login)()
            app.Click(login.btnCancel)
            Assert.True(app.Ended())
        End Using
    End Sub

    <Fact>
    Public Sub PickListSearchesTicksAndHandsOverProducts()
        Handheld.PrepareDevice(Handheld.Clerk)
        ' Three products, two of whose names contain 茶.
        Handheld.Local("insert U52 (U52_01,U52_02,U52_04,U52_07) values ('P001','綠茶','4710001','C1'),('P002','紅茶','4710002','C2'),('P003','咖啡','4710003','C3')")
        Using app As New Handheld
            Dim menu As fenleLor.Form1 = app.SignIn("U001", "1234")
            app.Click(menu.KMU703)
            Dim shortage As fenleLor.KMU703 = app.WaitFor(Of fenleLor.KMU703)()
            app.Click(shortage.btnOpWin)
            Dim pick As fenleLor.openwin = app.WaitFor(Of fenleLor.openwin)()
            app.Post(pick, Sub() pick.QryValue1.Text = "果汁")
            app.Click(pick.btnQry)
            Assert.Equal("查無符合資料!!", app.Message())

            app.Post(pick, Sub() pick.QryValue1.Text = "茶")
            app.Click(pick.btnQry)
            ' Searching 茶 matches 綠茶 and 紅茶 but not 咖啡, so the grid lists P001 and P002.
            Assert.Equal("P001,P002", app.Rows(pick.Grid1, "U52_01"))
            ' Row 1 is the second row, P002. Only the ticked row is handed over, so U52B ends with
            ' P002 and not P001.
            app.Tap(pick.Grid1, 1, 1)
            app.Click(pick.btnY, pick)
            app.WaitClosed(pick)
            ' The shortage form is synced before the database is read, so the handed-over product
            ' is already stored.
            app.Sync(shortage)
            Assert.Equal("P002", Handheld.LocalRows("select U52B_01 from U52B"))
        End Using
    End Sub
End Class
