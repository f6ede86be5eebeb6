''' <summary>The update jobs against the test's own SQL Server stand-in.</summary>
Public Class ServerJobs
    ''' <summary>
    ''' Taken once for the class in yyyy/MM/dd, the form the screens use for their last-update
    ''' dates.
    ''' </summary>
    Private Shared ReadOnly Today As String = Date.Today.ToString("yyyy/MM/dd")

    ''' <summary>Companies (one of them the head office, 0), accounts with password 1234, branches.</summary>
    Private Shared Sub Companies(ByVal central As Central)
        ' Company 0 is the head office; an account update stores A and B as companies but not 0.
        central.Exec("insert V01 values ('A','示範商行'),('B','第二商行'),('0','總部')")
        central.Exec("insert V02 values ('1','U001','王小明','qrst','E001'),('1','U002','李小華','qrst','E002')")
        ' Company A has two branches and B has one; the device's company decides which of them
        ' land in U55.
        central.Exec("insert V08 values ('A','1','台北店'),('A','2','台中店'),('B','1','高雄店')")
    End Sub

    ''' <summary>
    ''' Reaches settings from the sign-in screen's menu without signing in, so the update jobs run
    ''' with whatever accounts the device has.
    ''' </summary>
    Private Shared Function OpenSettings(ByVal app As Handheld) As fenleLor.KMU700
        Dim login As fenleLor.login = app.WaitFor(Of fenleLor.login)()
        app.Click(login.MenuItem1, login)
        Return app.WaitFor(Of fenleLor.KMU700)()
    End Function

    <Fact>
    Public Sub UpdateAccountsFromLoginReplacesTheLocalAccounts()
        Using central As New Central
            Companies(central)
            ' The device starts with only an old account, OLD1, so the update must replace the
            ' accounts rather than add to them.
            Handheld.PrepareDevice({"OLD1", "舊帳號", "0000"})
            central.Serve()
            Using app As New Handheld
                Dim login As fenleLor.login = app.WaitFor(Of fenleLor.login)()
                app.Click(login.MenuItem2, login)
                Assert.Equal("帳號資料更新完成!!", app.Message())
                ' The sign-in screen swaps its first-use note for today's update date.
                Assert.Equal("帳號最近更新日期：" & Today, app.Read(login, Function() login.msg1.Text))
                ' OLD1 is gone and exactly the two server accounts remain, with every column
                ' copied.
                Assert.Equal("1 1 U001 王小明 qrst E001,1 1 U002 李小華 qrst E002", Handheld.LocalRows("select * from U51 order by U51_01"))
                ' Only company A's two branches arrive; B's 高雄店 is left out.
                Assert.Equal("A 1 台北店,A 2 台中店", Handheld.LocalRows("select * from U55 order by U55_01"))
                ' U002 never existed on the device, so signing in with 1234 shows that the
                ' downloaded account works.
                Dim menu As fenleLor.Form1 = app.SignIn("U002", "1234")
                Assert.Equal("使用者：李小華", app.Read(menu, Function() menu.Text))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UpdateAccountsFromSettingsLeavesLocalDataWhenTheServerIsUnreachable()
        Using central As New Central
            Companies(central)
            Handheld.PrepareDevice(Handheld.Clerk)
            ' The address is set before Serve is called, so the first update cannot connect.
            Handheld.Local("update U50 set U50_01='127.0.0.1,1'")
            Using app As New Handheld
                Dim menu As fenleLor.Form1 = app.SignIn("U001", "1234")
                app.Click(menu.MenuItem1, menu)
                Dim settings As fenleLor.KMU700 = app.WaitFor(Of fenleLor.KMU700)()
                app.Click(settings.btnUpU51, settings)
                Assert.Equal("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!", app.Message())
                ' After the failure the settings screen is enabled again, and U51 still holds only
                ' U001.
                Assert.True(app.Read(settings, Function() settings.Enabled))
                Assert.Equal("U001", Handheld.LocalRows("select U51_01 from U51"))

                ' Once Serve has run, the same button with the same settings succeeds.
                central.Serve()
                app.Click(settings.btnUpU51, settings)
                Assert.Equal("帳號資料更新完成!!", app.Message())
                Assert.Equal("U001,U002", Handheld.LocalRows("select U51_01 from U51 order by U51_01"))
                ' U50A gets companies A and B but not the head office 0.
                Assert.Equal("A,B", Handheld.LocalRows("select U50A_00 from U50A order by U50A_00"))
                Assert.Equal(Today, app.Read(settings, Function() settings.U50_03.Text))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SavingANewCompanyDownloadsItsBranches()
        Using central As New Central
            Companies(central)
            ' This test calls no Serve; the device is pointed at central.Address instead.
            Handheld.ClearDevice()
            Using app As New Handheld
                Dim settings As fenleLor.KMU700 = app.WaitFor(Of fenleLor.KMU700)()
                app.Post(settings, Sub() settings.U50_01.Text = central.Address)
                app.Click(settings.btnSave, settings)
                Assert.Equal("存檔完成!!", app.Message())
                app.Click(settings.btnUpU51, settings)
                Assert.Equal("帳號資料更新完成!!", app.Message())

                ' Choosing company B and saving replaces U55 with B's single branch.
                app.Post(settings, Sub() settings.U50_00.SelectedValue = "B")
                app.Click(settings.btnSave, settings)
                Assert.Equal("存檔完成!!", app.Message())
                Assert.Equal("B 1 高雄店", Handheld.LocalRows("select * from U55"))
                ' Each branch-box row becomes its code and name, rows joined by commas (here only
                ' "1 高雄店"), followed by the company box's Enabled, which is False once a company
                ' is saved.
                Assert.Equal("1 高雄店 False", app.Read(settings, Function() String.Join(",", CType(settings.U50_00A.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1))) & " " & settings.U50_00.Enabled))
                ' Saved again before a branch is picked: the branch box is blank.
                app.Click(settings.btnSave, settings)
                Assert.Equal("存檔完成!!", app.Message())

                app.Post(settings, Sub() settings.U50_00A.SelectedValue = "1")
                app.Click(settings.btnSave, settings)
                Assert.Equal("存檔完成!!", app.Message())
                ' Picking branch 1 and saving stores company B and branch 1 in U50.
                Assert.Equal("B 1", Handheld.LocalRows("select U50_00,U50_00A from U50"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UpdatesFailingOnTheHandheldGiveTheSettingsScreenBack()
        Using central As New Central
            Companies(central)
            ' Company B lists its branch twice, and P001 has two main units in company B.
            central.Exec("insert V08 values ('B','1','高雄店')")
            central.Exec("insert I04 values ('P001','綠茶','600ml','4710001','DR','Y','P','C101')")
            central.Exec("insert I09 values ('B','P001','Y','瓶','1',1),('B','P001','Y','罐','1',1)")
            Handheld.ClearDevice()
            Using app As New Handheld
                Dim settings As fenleLor.KMU700 = app.WaitFor(Of fenleLor.KMU700)()
                app.Post(settings, Sub() settings.U50_01.Text = central.Address)
                app.Click(settings.btnSave, settings)
                ' These two messages are dismissed without checking, so the later Message calls
                ' return the failure texts.
                app.Message()
                app.Click(settings.btnUpU51, settings)
                app.Message()
                app.Post(settings, Sub() settings.U50_00.SelectedValue = "B")
                app.Click(settings.btnSave, settings)
                ' B's duplicate branch row breaks U55's uniqueness; the error text is shown and
                ' the screen is enabled again.
                Assert.Contains("UNIQUE constraint failed: U55", app.Message())
                Assert.True(app.Read(settings, Function() settings.Enabled))

                ' U001 now has an account in two companies.
                central.Exec("insert V02 values ('2','U001','王小明','qrst','E001')")
                app.Click(settings.btnUpU51, settings)
                ' The two V02 rows for U001 collide in U51.
                Assert.Contains("UNIQUE constraint failed: U51", app.Message())
                Assert.True(app.Read(settings, Function() settings.Enabled))
                app.Click(settings.btnUpU52, settings)
                ' P001's two main units in company B collide in U52.
                Assert.Contains("UNIQUE constraint failed: U52", app.Message())
                Assert.True(app.Read(settings, Function() settings.Enabled))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UpdateProductsTakesFinishedGoodsWithTheirMainUnit()
        Using central As New Central
            ' Only P001 and P002 have P in the seventh column; M001, marked M, does not arrive.
            central.Exec("insert I04 values ('P001','綠茶','600ml','4710001','DR','Y','P','C101'),('P002','紅茶','600ml','4710002','DR','N','P','C102'),('M001','紙箱','','4710009','PK','N','M','')")
            ' Units of company B are not company A's.
            central.Exec("insert I09 values ('A','P001','Y','瓶','1',1),('A','P001','N','箱','2',24),('B','P001','Y','罐','1',1),('B','P002','Y','箱','2',12)")
            Handheld.PrepareDevice(Handheld.Clerk)
            central.Serve()
            Using app As New Handheld
                Dim settings As fenleLor.KMU700 = OpenSettings(app)
                app.Click(settings.btnUpU52, settings)
                Assert.Equal("成品資料更新完成!!", app.Message())
                ' P001 takes company A's main unit, code 1 瓶, and not the 24-bottle box. P002's
                ' only main unit belongs to company B, so its unit code and name are blank, which
                ' leaves three spaces after 4710002. The last column copies I04's Y or N.
                Assert.Equal("P001 綠茶 600ml 4710001 1 瓶 DR C101 Y,P002 紅茶 600ml 4710002   DR C102 N", Handheld.LocalRows("select * from U52 order by U52_01"))
                ' The products date box shows today.
                Assert.Equal(Today, app.Read(settings, Function() settings.U50_04.Text))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UpdateVendorsTakesOnlyVendors()
        Using central As New Central
            ' V001 has 2 in the last column and C001 has 1. Only V001 arrives, and it keeps four
            ' columns, since the last column is not stored.
            central.Exec("insert V34 values ('1','V001','大同食品股份有限公司','大同食品','2'),('1','C001','好客戶有限公司','好客戶','1')")
            Handheld.PrepareDevice(Handheld.Clerk)
            central.Serve()
            Using app As New Handheld
                Dim settings As fenleLor.KMU700 = OpenSettings(app)
                app.Click(settings.btnUpU53, settings)
                Assert.Equal("廠商資料更新完成!!", app.Message())
                Assert.Equal("1 V001 大同食品股份有限公司 大同食品", Handheld.LocalRows("select * from U53"))
                ' The vendors date box shows today.
                Assert.Equal(Today, app.Read(settings, Function() settings.U50_05.Text))
            End Using
        End Using
    End Sub
End Class
