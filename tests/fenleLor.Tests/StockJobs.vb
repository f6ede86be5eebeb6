''' <summary>Shelf shortage (KMU703), vendor receiving (KMU704) and picking locations (KMU706) against the test's own server.</summary>
Public Class StockJobs
    ''' <summary>
    ''' A batch number is this six-digit date followed by a three-digit sequence, e.g. Day &amp;
    ''' "005".
    ''' </summary>
    Private Shared ReadOnly Day As String = Date.Today.ToString("yyMMdd")

    ''' <summary>Three products on the handheld (P002's unit is a box of 24 on the server) and two vendors.</summary>
    Private Shared Function Start(ByVal central As Central) As Handheld
        ' For company A, P002's main unit is box code 2 holding 24. This is what turns a count of
        ' 4 boxes into 96 in the receiving test.
        central.Exec("insert I09 values ('A','P001','Y','瓶','1',1),('A','P002','N','瓶','1',1),('A','P002','Y','箱','2',24)")
        Handheld.PrepareDevice(Handheld.Clerk)
        ' Of the three products, only P001 carries Y in the last column.
        Handheld.Local("insert U52 values ('P001','綠茶','600ml','4710001','1','瓶','DR','C1','Y'),('P002','紅茶','600ml','4710002','2','箱','DR','C2','N'),('P003','咖啡','200g','4710003','1','包','DR','C3','N')")
        Handheld.Local("insert U53 values ('1','V001','大同食品股份有限公司','大同食品'),('1','V002','統一企業股份有限公司','統一')")
        ' Serve runs before the Handheld is created, so the program starts with the server up; the
        ' caller's Using disposes the returned Handheld.
        central.Serve()
        Return New Handheld
    End Function

    <Fact>
    Public Sub ShelfShortageListsItemsAndUploadsThemUnderTheDaysNextBatch()
        Using central As New Central, app As Handheld = Start(central)
            ' Today's highest batch is 004. The 009 batch has the same prefix but an old date, so
            ' it is not counted and the upload takes 005.
            central.Exec("insert U17 (U17_00,U17_01,U17_02,U17_04) values ('A','" & Day & "004','" & Date.Today.ToString("yyyy/MM/dd") & "',1),('A','" & Day & "009','2001/01/01',1)")
            ' The list of another company on the same handheld stays through clearing and uploading.
            Handheld.Local("insert U52B values ('B','P009',1)")
            Dim form As fenleLor.KMU703 = app.Open(Of fenleLor.KMU703)(Function(m) m.KMU703)
            ' P003 is scanned only to give the clearing something to remove.
            app.Scan(form.U52_04, "4710003")
            app.Click(form.btnCancel, form)
            Assert.Equal("確定要清除缺貨資料?", app.Confirm(True))
            app.Sync(form)
            ' Clearing empties the grid, while company B's P009 stays, as the last checks show.
            Assert.Equal("", app.Rows(form.Grid1, "U52_01"))

            app.Scan(form.U52_04, "4719999")
            Assert.Equal("查無該條碼品項!!", app.Message())
            app.Scan(form.U52_04, "4710001")
            app.Scan(form.U52_04, "4710001")
            ' Scanning the same barcode twice is refused on the second scan.
            Assert.Equal("該品項已存在!!", app.Message())
            app.Click(form.btnOpWin)
            ' Picking two rows of the list adds P002 and P003 after the scanned P001.
            app.Pick(1, 2)
            app.Sync(form)
            ' Each row joins its two columns with a space, so a row whose U52_08 is blank ends in
            ' a space; only P001 shows Y.
            Assert.Equal("P001 Y,P002 ,P003 ", app.Rows(form.Grid1, "U52_01", "U52_08"))
            app.Tap(form.Grid1, 1, 0)
            ' Tapping row 1 targets the second row, and the confirmation names it: 紅茶.
            Assert.Equal("確定要刪除該品項? [紅茶]", app.Confirm(True))
            app.Sync(form)
            Assert.Equal("P001,P003", app.Rows(form.Grid1, "U52_01"))

            app.Click(form.btnUL, form)
            Assert.Equal("確定要上傳缺貨資料?", app.Confirm(True))
            Assert.Equal("缺貨資料上傳完成!!", app.Message())
            ' Both lines share batch 005 and are numbered 1 and 2 in U17_04 in grid order,
            ' carrying the user IDs U0012 and U001.
            Assert.Equal(Day & "005 1 1 P001 1 U0012 0 U001," & Day & "005 1 2 P003 1 U0012 0 U001",
                         central.Rows("select U17_01,U17_00A,U17_04,U17_05,U17_07,U17_08,U17_09,U17_96 from U17 where U17_01 like '%005' order by U17_04"))
            ' Company A's uploaded list is removed; B's row stays.
            Assert.Equal("B P009", Handheld.LocalRows("select U52B_00,U52B_01 from U52B"))
            Assert.Equal("", app.Rows(form.Grid1, "U52_01"))
        End Using
    End Sub

    <Fact>
    Public Sub ShelfShortageFailingUploadKeepsTheListAndTheDayStartsAt001()
        Using central As New Central, app As Handheld = Start(central)
            Dim form As fenleLor.KMU703 = app.Open(Of fenleLor.KMU703)(Function(m) m.KMU703)
            app.Scan(form.U52_04, "4710001")
            app.Scan(form.U52_04, "4710002")
            ' Another system has written line 2 of today's first batch, without its date.
            central.Exec("insert U17 (U17_00,U17_01,U17_04) values ('A','" & Day & "001',2)")
            app.Click(form.btnUL, form)
            app.Confirm(True)
            Assert.Equal("缺貨資料上傳失敗!!", app.Message())
            ' A second message follows the failure and is only dismissed.
            app.Message()
            Assert.Equal("", central.Rows("select U17_05 from U17"))
            ' The handheld keeps both products in scan order.
            Assert.Equal("P001,P002", Handheld.LocalRows("select U52B_01 from U52B order by U52B_02"))

            central.Exec("delete U17")
            app.Click(form.btnUL, form)
            app.Confirm(True)
            Assert.Equal("缺貨資料上傳完成!!", app.Message())
            Assert.Equal(Day & "001 1 P001," & Day & "001 2 P002", central.Rows("select U17_01,U17_04,U17_05 from U17 order by U17_04"))
        End Using
    End Sub

    ''' <summary>A receipt of company B left counted on the same handheld, which company A's work leaves alone.</summary>
    Private Shared Sub OtherCompanysReceipt()
        ' This receipt belongs to company B, so company A's upload and vendor change must leave it
        ' in place.
        Handheld.Local("insert U56 values ('B','tempKey',getdate(),'V002','U0099')")
        Handheld.Local("insert U57 values ('B','tempKey',getdate(),1,'P003',7)")
    End Sub

    <Fact>
    Public Sub VendorReceivingCountsItemsAndUploadsLinesAndHeader()
        Using central As New Central, app As Handheld = Start(central)
            OtherCompanysReceipt()
            Dim form As fenleLor.KMU704 = app.Open(Of fenleLor.KMU704)(Function(m) m.KMU704)
            Assert.Equal("王小明", app.Read(form, Function() form.U56_08.Text))
            app.Scan(form.U56_04, "V999")
            Assert.Equal("查無該廠商代號!!", app.Message())
            app.Scan(form.U56_04, "V001")
            app.Sync(form)
            ' A known vendor fills in its short name and locks the vendor box.
            Assert.Equal("大同食品 True", app.Read(form, Function() form.U56_04A.Text & " " & form.U56_04.ReadOnly))

            app.Scan(form.U52_04, "4710002")
            app.Sync(form)
            ' Scanning a product shows its name and unit from U52 and starts its count at 0.
            Assert.Equal("紅茶 箱 0", app.Read(form, Function() form.U52_02.Text & " " & form.U52_05.Text & " " & form.U57_52.Text))
            app.Scan(form.U57_52, "3")
            app.Scan(form.U52_04, "4710001")
            app.Scan(form.U57_52, "5")
            app.Scan(form.U52_04, "4710002")
            app.Sync(form)
            ' Scanning P002 again brings back its count of 3; entering 4 then replaces it instead
            ' of adding, as the grid shows.
            Assert.Equal("3", app.Read(form, Function() form.U57_52.Text))
            app.Scan(form.U57_52, "4")
            app.Sync(form)
            Assert.Equal("P002 4,P001 5", app.Rows(form.Grid1, "U52_01", "U57_52"))
            ' Tapping row 1 removes P001 with no confirmation.
            app.Tap(form.Grid1, 1, 0)
            app.Sync(form)
            Assert.Equal("P002 4", app.Rows(form.Grid1, "U52_01", "U57_52"))

            app.Click(form.btnUL, form)
            Assert.Equal("確定要上傳點收資料?", app.Confirm(True))
            Assert.Equal("點收資料上傳完成!!", app.Message())
            Assert.Equal(Day & "001 1 P002 2 4 96 U001", central.Rows("select U19_01,U19_04,U19_05,U19_07,U19_52,U19_55,U19_96 from U19"))
            ' The header carries vendor V001 and both user IDs.
            Assert.Equal(Day & "001 1 V001 N U0012 U001", central.Rows("select U18_01,U18_00A,U18_04,U18_09,U18_08,U18_96 from U18"))
            ' Company A's receipt is removed after upload; only B's header and line remain.
            Assert.Equal("B B", Handheld.LocalRows("select U56_00,(select U57_00 from U57) from U56"))
            ' The vendor box is emptied and editable again for the next receipt.
            Assert.Equal(" False", app.Read(form, Function() form.U56_04.Text & " " & form.U56_04.ReadOnly))
        End Using
    End Sub

    <Fact>
    Public Sub VendorReceivingPickListChangeOfVendorAndFailingUpload()
        Using central As New Central, app As Handheld = Start(central)
            OtherCompanysReceipt()
            Dim form As fenleLor.KMU704 = app.Open(Of fenleLor.KMU704)(Function(m) m.KMU704)
            app.Click(form.btnOpWin)
            ' Picking row 1 of the list selects the second vendor, V002.
            app.Pick(1)
            app.Sync(form)
            Assert.Equal("V002 統一", app.Read(form, Function() form.U56_04.Text & " " & form.U56_04A.Text))
            app.Scan(form.U52_04, "4710001")
            app.Scan(form.U57_52, "2")
            app.Click(form.btnChg, form)
            ' Changing vendor with items counted asks first. Confirming deletes A's receipt, keeps
            ' B's, and unlocks the vendor box.
            Assert.Equal("尚有廠商點貨資料 更換廠商將清除點貨資料，是否繼續?", app.Confirm(True))
            app.Sync(form)
            Assert.Equal("B B False", Handheld.LocalRows("select U56_00,(select U57_00 from U57) from U56") & " " & app.Read(form, Function() form.U56_04.ReadOnly))

            app.Scan(form.U56_04, "V001")
            app.Scan(form.U52_04, "4710001")
            app.Scan(form.U57_52, "6")
            ' Another system has already written today's first receipt header.
            central.Exec("insert U18 (U18_00,U18_01) values ('A','" & Day & "001')")
            app.Click(form.btnUL, form)
            app.Confirm(True)
            Assert.Equal("點收資料上傳失敗!!", app.Message())
            ' When the header fails, no lines reach U19.
            Assert.Equal("0", central.Rows("select count(*) from U19"))
            ' The handheld keeps company A's receipt, vendor V001 with a count of 6, for a retry.
            Assert.Equal("V001 P001 6", Handheld.LocalRows("select U56_04,U57_05,U57_52 from U57 join U56 on U56_00=U57_00 and U56_01=U57_01 where U57_00='A'"))
        End Using
    End Sub

    <Fact>
    Public Sub PickingLocationsAreListedRefreshedAndCleared()
        Using central As New Central, app As Handheld = Start(central)
            ' Under 1, P001 has two locations and P002 has one. P002's C-01 row has 2 in the
            ' second column and is not listed.
            central.Exec("insert I08 values ('A','1','P001','A-01','01',12),('A','1','P001','A-02','02',6),('A','1','P002','B-01','01',24),('A','2','P002','C-01','01',30)")
            Dim form As fenleLor.KMU706 = app.Open(Of fenleLor.KMU706)(Function(m) m.KMU706)
            app.Scan(form.U52_04, "4719999")
            Assert.Equal("查無該條碼品項!!", app.Message())
            app.Scan(form.U52_04, "4710001")
            app.Scan(form.U52_04, "4710001")
            Assert.Equal("該品項已存在!!", app.Message())
            app.Click(form.btnOpWin)
            app.Pick(1)
            app.Sync(form)
            ' Newest first; the two rows of P001 came at the same moment.
            Assert.StartsWith("P002 B-01,", app.Rows(form.Grid1, "U52_01", "U54_02"))
            ' The rows are sorted before comparing because the two P001 rows may come in either
            ' order.
            Assert.Equal("P001 A-01,P001 A-02,P002 B-01", String.Join(",", app.Rows(form.Grid1, "U52_01", "U54_02").Split(","c).OrderBy(Function(r) r)))
            ' The pick list opened and cancelled leaves the refresh working.
            app.Click(form.btnOpWin)
            app.CancelPick()

            ' Both P002 rows change, but only the listed one shows as B-02 after the refresh.
            central.Exec("update I08 set I08_02='B-02' where I08_01='P002'")
            app.Click(form.btnRe)
            Assert.Equal("是否重新讀取儲位資料?", app.Confirm(True))
            app.Sync(form)
            Assert.Contains("P002 B-02", app.Rows(form.Grid1, "U52_01", "U54_02"))

            app.Click(form.btnCancel, form)
            Assert.Equal("是否清除儲位資料?", app.Confirm(True))
            app.Sync(form)
            ' Clearing after confirmation leaves the grid empty.
            Assert.Equal("", app.Rows(form.Grid1, "U52_01"))
        End Using
    End Sub
End Class
