''' <summary>Bins by product (KMU701), by location (KMU702) and bin transfer (KMU705) against the test's own server.</summary>
Public Class BinJobs
    ''' <summary>Two products on the handheld; on the server, bins of company A, branch 1 (and one of branch 2).</summary>
    Private Shared Function Start(ByVal central As Central) As Handheld
        ' Branch 2's P001 at A-03 sits beside branch 1's rows. The device is set to company A,
        ' branch 1, so P001's bin lists below show A-01 and A-02 but never A-03.
        central.Exec("insert U15 values ('A','1','P001','A-01','2026-12-01 09:00:00','U009','2026-12-01 09:00:00')," &
                     "('A','1','P001','A-02','2026-12-02 09:00:00','U009','2026-12-02 09:00:00')," &
                     "('A','1','P002','A-01','2026-12-03 09:00:00','U009','2026-12-03 09:00:00')," &
                     "('A','2','P001','A-03','2026-12-04 09:00:00','U009','2026-12-04 09:00:00')")
        ' PrepareDevice empties the device folder and builds U50 and U51 anew. The products must
        ' therefore be inserted after it, and Serve must follow it to write this server's loopback
        ' address into the fresh U50.
        Handheld.PrepareDevice(Handheld.Clerk)
        Handheld.Local("insert U52 (U52_01,U52_02,U52_04,U52_07) values ('P001','綠茶','4710001','C1'),('P002','紅茶','4710002','C2'),('P003','咖啡','4710003','C3')")
        central.Serve()
        ' The program's thread starts only here, once the local database and settings are in place
        ' for its Main to read.
        Return New Handheld
    End Function

    ''' <summary>The six bin boxes of KMU701, each as its bin and tick (Y or N), empty boxes left out.</summary>
    Private Shared Function Bins(ByVal app As Handheld, ByVal form As fenleLor.KMU701) As String
        ' Each box pairs with its tick by position. An empty, unticked box yields " N", which
        ' trims to "N" and is dropped. For boxes A-02 and A-01, both ticked, plus four empty ones,
        ' the result is "A-02 Y,A-01 Y".
        Return app.Read(form, Function() String.Join(",", {form.U54_02A, form.U54_02B, form.U54_02C, form.U54_02D, form.U54_02E, form.U54_02F}.Zip({form.U54_02A_chk, form.U54_02B_chk, form.U54_02C_chk, form.U54_02D_chk, form.U54_02E_chk, form.U54_02F_chk}, Function(box, tick) box.Text & If(tick.Checked, " Y", " N")).Where(Function(s) s.Trim <> "N")))
    End Function

    <Fact>
    Public Sub BinsByProductAreDownloadedEditedAndUploaded()
        Using central As New Central, app As Handheld = Start(central)
            Dim form As fenleLor.KMU701 = app.Open(Of fenleLor.KMU701)(Function(m) m.KMU701)
            app.Scan(form.U52_04, "4719999")
            Assert.Equal("查無該條碼品項!!", app.Message())
            app.Scan(form.U52_04, "4710001")
            app.Sync(form)
            ' The assertion fixes A-02 ahead of A-01, so any change in the order the boxes are
            ' filled fails here.
            Assert.Equal("A-02 Y,A-01 Y", Bins(app, form))
            ' The pick list opened and cancelled leaves P001 the product being edited.
            app.Click(form.btnOpWin)
            app.CancelPick()

            app.Scan(form.U54_02, "")
            Assert.Equal("新儲位不可空白!!", app.Message())
            ' Entered bins are compared and shown in upper case. "a-02" therefore clashes with the
            ' downloaded A-02, and "b-09" appears below as B-09.
            app.Scan(form.U54_02, "a-02")
            Assert.Equal("該儲位已存在!!", app.Message())
            app.Scan(form.U54_02, "b-09")
            ' The new bin takes the first box and pushes the others down one, so A-01 now sits in
            ' box C. Clicking that tick clears it, giving "B-09 Y,A-02 Y,A-01 N".
            app.Click(form.U54_02C_chk)
            app.Sync(form)
            Assert.Equal("B-09 Y,A-02 Y,A-01 N", Bins(app, form))

            app.Click(form.btnRe)
            Assert.Equal("是否重新讀取該品項的儲位資料?", app.Confirm(True))
            app.Sync(form)
            ' Rereading drops both the added B-09 and the cleared tick, returning to the server's
            ' two bins.
            Assert.Equal("A-02 Y,A-01 Y", Bins(app, form))

            app.Scan(form.U54_02, "b-09")
            ' After B-09 is added again the boxes read B-09, A-02, A-01, so box B's tick belongs
            ' to A-02.
            app.Click(form.U54_02B_chk)
            app.Click(form.btnUL, form)
            Assert.Equal("確定要上傳儲位資料?", app.Confirm(True))
            Assert.Equal("儲位資料上傳完成!!", app.Message())
            ' The unticked A-02 is gone. A-01 keeps its former user U009, and the new B-09 carries
            ' the signed-in clerk U001.
            Assert.Equal("P001 A-01 U009,P001 B-09 U001", central.Rows("select U15_01,U15_02,U15_96 from U15 where U15_00A='1' and U15_01='P001' order by U15_02"))
            Assert.Equal("0 0", Handheld.LocalRows("select count(*),(select count(*) from U52A) from U54"))
            ' With every box empty, Bins gives "" and the emptied grid gives "", so the joined
            ' result is ",".
            Assert.Equal(",", Bins(app, form) & "," & app.Rows(form.Grid1, "U52_01"))
        End Using
    End Sub

    <Fact>
    Public Sub BinsByProductFailingUploadKeepsBothSidesAsTheyWere()
        Using central As New Central, app As Handheld = Start(central)
            Dim form As fenleLor.KMU701 = app.Open(Of fenleLor.KMU701)(Function(m) m.KMU701)
            app.Scan(form.U52_04, "4710001")
            app.Scan(form.U54_02, "B-09")
            app.Click(form.U54_02C_chk)
            app.Sync(form)
            ' Meanwhile another handheld puts the product into B-09.
            central.Exec("insert U15 values ('A','1','P001','B-09','2026-12-05 09:00:00','U009','2026-12-05 09:00:00')")
            app.Click(form.btnUL, form)
            app.Confirm(True)
            Assert.Equal("儲位資料上傳失敗!!", app.Message())
            ' A-01, which the upload would have removed, is still there, so nothing of the failed
            ' upload reached the server.
            Assert.Equal("A-01,A-02,B-09", central.Rows("select U15_02 from U15 where U15_00A='1' and U15_01='P001' order by U15_02"))
            ' The handheld keeps the boxes exactly as they were before the upload.
            Assert.Equal("B-09 Y,A-02 Y,A-01 N", Bins(app, form))

            app.Click(form.btnCancel, form)
            Assert.Equal("是否清除儲位資料?", app.Confirm(True))
            Assert.Equal("0", Handheld.LocalRows("select count(*) from U54"))
        End Using
    End Sub

    <Fact>
    Public Sub BinsByLocationAreDownloadedEditedAndUploaded()
        Using central As New Central, app As Handheld = Start(central)
            Dim form As fenleLor.KMU702 = app.Open(Of fenleLor.KMU702)(Function(m) m.KMU702)
            app.Scan(form.U52_04, "4710003")
            ' In KMU702 a location must be scanned before any product.
            Assert.Equal("儲位不可空白!!", app.Message())
            ' P001 is held at A-02 as well, which stays as it was while A-01 is edited and sent.
            app.Scan(form.U54_02, "A-02")
            app.Scan(form.U54_02, "a-01")
            app.Sync(form)
            Assert.Equal("A-01", app.Read(form, Function() form.U54_02A.Text))
            ' V marks a ticked row. U54_new 0 marks a product already at the location on the
            ' server.
            Assert.Equal("V P001 0,V P002 0", app.Rows(form.Grid1, "U54_chk", "U54_01", "U54_new"))

            app.Scan(form.U52_04, "4710002")
            Assert.Equal("該品項已存在!!", app.Message())
            app.Scan(form.U52_04, "4710003")
            ' Row 0, column 1 is P001's tick. Clearing it makes the upload remove P001 from A-01.
            app.Tap(form.Grid1, 0, 1)
            app.Sync(form)
            Assert.Equal(" P001 0,V P002 0,V P003 1", app.Rows(form.Grid1, "U54_chk", "U54_01", "U54_new"))

            app.Click(form.btnUL, form)
            Assert.Equal("確定要上傳儲位資料?", app.Confirm(True))
            Assert.Equal("儲位資料上傳完成!!", app.Message())
            Assert.Equal("P002,P003", central.Rows("select U15_01 from U15 where U15_00A='1' and U15_02='A-01' order by U15_01"))
            Assert.Equal("P001 A-02 Y", Handheld.LocalRows("select U54_01,U54_02,U54_chk from U54A"))
            Assert.Equal("", app.Rows(form.Grid1, "U54_01"))
        End Using
    End Sub

    <Fact>
    Public Sub BinsByLocationPickListAndRereading()
        Using central As New Central, app As Handheld = Start(central)
            Dim form As fenleLor.KMU702 = app.Open(Of fenleLor.KMU702)(Function(m) m.KMU702)
            app.Scan(form.U54_02, "A-02")
            app.Click(form.btnOpWin)
            ' Rows 1 and 2 of the pick list come back as P002 and P003. They join A-02 with
            ' U54_new 1, beside P001's existing 0.
            app.Pick(1, 2)
            app.Sync(form)
            Assert.Equal("V P001 0,V P002 1,V P003 1", app.Rows(form.Grid1, "U54_chk", "U54_01", "U54_new"))

            app.Click(form.btnRe)
            Assert.Equal("是否重新讀取該儲位資料?", app.Confirm(True))
            app.Sync(form)
            ' Rereading drops both picked products and leaves only the server's P001.
            Assert.Equal("V P001 0", app.Rows(form.Grid1, "U54_chk", "U54_01", "U54_new"))
        End Using
    End Sub

    <Fact>
    Public Sub BinTransferMovesTheTickedItems()
        Using central As New Central, app As Handheld = Start(central)
            Dim form As fenleLor.KMU705 = app.Open(Of fenleLor.KMU705)(Function(m) m.KMU705)
            app.Scan(form.U54_02, "a-02")
            app.Scan(form.U54_02, "a-01")
            app.Sync(form)
            ' A-01 replaced A-02 as the source. Its two products arrive unticked, shown by the
            ' leading space.
            Assert.Equal(" P001, P002", app.Rows(form.Grid1, "U54_chk", "U54_01"))
            app.Click(form.btnUL, form)
            Assert.Equal("移轉儲位不可空白!!", app.Message())
            app.Scan(form.U54_02B, "a-01")
            ' The target is compared with the source in upper case, so "a-01" equals A-01.
            Assert.Equal("不可移轉至原本儲位!!", app.Message())

            app.Tap(form.Grid1, 0, 1)
            app.Sync(form)
            ' A-02's rows, read by the first scan, stay in U54A with their ticks cleared.
            Assert.Equal("N", Handheld.LocalRows("select U54_chk from U54A where U54_02='A-02'"))
            app.Scan(form.U54_02B, "c-07")
            app.Click(form.btnUL, form)
            ' C-07 has no rows on the server, so the confirmation carries a warning line ahead of
            ' the usual question.
            Assert.Equal("提醒：移轉至C-07，該儲位目前不存在!! 確定要移轉儲位資料?", app.Confirm(True))
            Assert.Equal("儲位資料移轉完成!!", app.Message())
            ' Only the ticked P001 moved, from A-01 to C-07, under the clerk's account. P002 stays
            ' at A-01, and P001's A-02 row is untouched.
            Assert.Equal("P001 A-02 U009,P001 C-07 U001,P002 A-01 U009", central.Rows("select U15_01,U15_02,U15_96 from U15 where U15_00A='1' order by U15_01,U15_02"))
            Assert.Equal(" P002", app.Rows(form.Grid1, "U54_chk", "U54_01"))
        End Using
    End Sub

    <Fact>
    Public Sub BinTransferFailingPartWayKeepsBothSidesAsTheyWere()
        Using central As New Central, app As Handheld = Start(central)
            Dim form As fenleLor.KMU705 = app.Open(Of fenleLor.KMU705)(Function(m) m.KMU705)
            app.Scan(form.U54_02, "A-01")
            app.Tap(form.Grid1, 0, 1)
            app.Tap(form.Grid1, 1, 1)
            ' P001 already sits at A-02 on the server, so this transfer is expected to fail.
            ' Because A-02 exists, the confirmation has no warning line.
            app.Scan(form.U54_02B, "A-02")
            app.Click(form.btnUL, form)
            Assert.Equal("確定要移轉儲位資料?", app.Confirm(True))
            Assert.Equal("儲位資料移轉失敗!!", app.Message())
            ' Neither P002's move nor P001's removal from A-01 reached the server.
            Assert.Equal("P001 A-01,P001 A-02,P002 A-01", central.Rows("select U15_01,U15_02 from U15 where U15_00A='1' order by U15_01,U15_02"))
            Assert.Equal("V P001,V P002", app.Rows(form.Grid1, "U54_chk", "U54_01"))
        End Using
    End Sub
End Class
