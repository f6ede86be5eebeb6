''' <summary>
''' Acts as a lookup form over a local SQL Server Compact database, where the text in Key selects
''' table U52 or U53 and so drives the title, search labels, grid columns and query. On load the
''' grid is styled and bound to an empty result. The query button then re-runs the search using
''' whichever search boxes are filled. When MutiSelect is "Y", clicking a row toggles a "V" mark in
''' its chk column, and the OK and cancel buttons leave "Y" or "N" in YN before closing. Focus
''' changes on the search boxes switch the on-screen input panel between handwriting and 注音.
''' </summary>
Public Class openwin

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub

#Region "開窗"
    Private Sub Grid1_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        Dim RowNum As Integer
        Try
            ' The grid is disabled while the mark is changed and re-enabled on both the normal and
            ' the error path, so a failed toggle does not leave it locked.
            Grid1.Enabled = False
            RowNum = Grid1.CurrentRowIndex
            If MutiSelect.Text = "Y" Then
                ' Toggles column 0, the chk column that RefreshGrid fills with '' in every row: ""
                ' becomes "V" and "V" becomes "". If the current index has no matching row, the
                ' exception is swallowed below.
                CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(0) = IIf(CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(0) = "", "V", "")
            End If
            ' Re-selects the clicked row so it stays highlighted after the change.
            Grid1.Select(RowNum)
            Grid1.Enabled = True
        Catch ex As Exception
            Grid1.Enabled = True
            Exit Sub
        End Try
    End Sub
    Private Sub btnQry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQry.Click
        ' False means the real filters apply, unlike the empty load-time query.
        RefreshGrid(False)
        If CType(Grid1.DataSource, DataTable).Rows.Count = 0 Then
            MsgBox("查無符合資料!!")
            Exit Sub
        Else
        End If
    End Sub
    ''' <summary>
    ''' Widths are fractions of screen width summing to 1.175 with the check column, e.g. on a
    ''' 480-pixel screen 24+150+270+120 = 564 pixels, wider than the screen.
    ''' </summary>
    Sub CreateGrid()
        Dim myCheck As New DataGridTextBoxColumn
        Dim myCol1 As New DataGridTextBoxColumn
        Dim myCol2 As New DataGridTextBoxColumn
        Dim myCol3 As New DataGridTextBoxColumn

        Dim myGridTableStyle As New DataGridTableStyle

        With myCheck
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = ""
            .MappingName = "chk"
            .Width = 0.05 * Screen.PrimaryScreen.Bounds.Width
        End With

        ' Only U52 and U53 are configured; for any other key the three columns get no mapping
        ' name.
        Select Case Key.Text.Trim
            Case "U52"
                With myCol1
                    .Format = ""
                    .FormatInfo = Nothing
                    .HeaderText = "品號"
                    .MappingName = "U52_01"
                    .Width = 0.3125 * Screen.PrimaryScreen.Bounds.Width
                End With
                With myCol2
                    .Format = ""
                    .FormatInfo = Nothing
                    .HeaderText = "品名"
                    .MappingName = "U52_02"
                    .Width = 0.5625 * Screen.PrimaryScreen.Bounds.Width
                End With
                With myCol3
                    .Format = ""
                    .FormatInfo = Nothing
                    .HeaderText = "卡號"
                    .MappingName = "U52_07"
                    .Width = 0.25 * Screen.PrimaryScreen.Bounds.Width
                End With
            Case "U53"
                With myCol1
                    .Format = ""
                    .FormatInfo = Nothing
                    .HeaderText = "廠商代號"
                    .MappingName = "U53_01"
                    .Width = 0.3125 * Screen.PrimaryScreen.Bounds.Width
                End With
                With myCol2
                    .Format = ""
                    .FormatInfo = Nothing
                    .HeaderText = "廠商名稱"
                    .MappingName = "U53_02"
                    .Width = 0.5625 * Screen.PrimaryScreen.Bounds.Width
                End With
                With myCol3
                    .Format = ""
                    .FormatInfo = Nothing
                    .HeaderText = "廠商簡稱"
                    .MappingName = "U53_03"
                    .Width = 0.25 * Screen.PrimaryScreen.Bounds.Width
                End With
        End Select

        ' Must equal the table name "dsMain" that RefreshGrid fills and binds, or the style is not
        ' applied to the grid.
        myGridTableStyle.MappingName = "dsMain"
        ' The check column is shown only in multi-select mode, although the query always returns
        ' chk.
        If MutiSelect.Text = "Y" Then
            myGridTableStyle.GridColumnStyles.Add(myCheck)
        End If
        myGridTableStyle.GridColumnStyles.Add(myCol1)
        myGridTableStyle.GridColumnStyles.Add(myCol2)
        myGridTableStyle.GridColumnStyles.Add(myCol3)
        Grid1.TableStyles.Add(myGridTableStyle)
    End Sub
    ''' <summary>
    ''' Load=True appends "and 1=2", which returns no rows but still gives the table its columns, so
    ''' the grid can be bound and styled before any search.
    ''' </summary>
    Private Sub RefreshGrid(ByVal Load As Boolean)
        Me.Enabled = False
        Dim DA As SqlServerCe.SqlCeDataAdapter
        Dim conn As New SqlServerCe.SqlCeConnection(ConnectStringCe)
        Dim SQL1 As String
        Dim DS1 As New DataSet
        Dim CMD As New SqlServerCe.SqlCeCommand
        SQL1 = ""
        conn.Open()
        Select Case Key.Text.Trim
            Case "U52"
                ' The query starts with "where 1=1" so each optional filter can simply be appended
                ' with "and". U52_04 is fetched but has no column style, so it stays in the table
                ' without being shown.
                SQL1 = "select '' chk,U52_01,U52_02,U52_04,U52_07 from U52 where 1=1 "
                If Load = True Then
                    SQL1 = SQL1 & "and 1=2 "
                End If
                ' Each non-empty box adds a contains match passed as a parameter, e.g. "bolt" in
                ' QryValue1 gives U52_02 like '%bolt%'. With every box empty, no filter is added
                ' and all rows are returned.
                If QryValue1.Text.Trim <> "" Then
                    SQL1 = SQL1 & "and U52_02 like @QryValue1 "
                    CMD.Parameters.Add(New SqlServerCe.SqlCeParameter("@QryValue1", "%" & QryValue1.Text.Trim & "%"))
                End If
                If QryValue2.Text.Trim <> "" Then
                    SQL1 = SQL1 & "and U52_07 like @QryValue2 "
                    CMD.Parameters.Add(New SqlServerCe.SqlCeParameter("@QryValue2", "%" & QryValue2.Text.Trim & "%"))
                End If
                If QryValue3.Text.Trim <> "" Then
                    SQL1 = SQL1 & "and U52_01 like @QryValue3 "
                    CMD.Parameters.Add(New SqlServerCe.SqlCeParameter("@QryValue3", "%" & QryValue3.Text.Trim & "%"))
                End If
            ' The box-to-column mapping differs per table and follows the labels set in
            ' openwin_Load: box 1 is the name, box 2 the code, and box 3 the short name.
            Case "U53"
                SQL1 = "select '' chk,U53_01,U53_02,U53_03 from U53 where 1=1 "
                If Load = True Then
                    SQL1 = SQL1 & "and 1=2 "
                End If
                If QryValue1.Text.Trim <> "" Then
                    SQL1 = SQL1 & "and U53_02 like @QryValue1 "
                    CMD.Parameters.Add(New SqlServerCe.SqlCeParameter("@QryValue1", "%" & QryValue1.Text.Trim & "%"))
                End If
                If QryValue2.Text.Trim <> "" Then
                    SQL1 = SQL1 & "and U53_01 like @QryValue2 "
                    CMD.Parameters.Add(New SqlServerCe.SqlCeParameter("@QryValue2", "%" & QryValue2.Text.Trim & "%"))
                End If
                If QryValue3.Text.Trim <> "" Then
                    SQL1 = SQL1 & "and U53_03 like @QryValue3 "
                    CMD.Parameters.Add(New SqlServerCe.SqlCeParameter("@QryValue3", "%" & QryValue3.Text.Trim & "%"))
                End If
        End Select

        CMD.CommandText = SQL1
        CMD.Connection = conn
        DA = New SqlServerCe.SqlCeDataAdapter(CMD)
        DA.Fill(DS1, "dsMain")

        Grid1.DataSource = DS1.Tables("dsMain")
        conn.Close()
        Me.Enabled = True
        Grid1.Focus()
        If CType(Grid1.DataSource, DataTable).Rows.Count > 0 Then
            ' Clears the highlight the grid places on the first row after binding.
            Grid1.UnSelect(0)
        End If

    End Sub
    Private Sub openwin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On screens exactly 800 pixels tall the grid is made taller, and otherwise it keeps its
        ' designed height.
        If Screen.PrimaryScreen.Bounds.Height = 800 Then
            Grid1.Height = 550
        End If

        Select Case Key.Text.Trim
            Case "U52"
                Me.Text = "品號開窗查詢"
                QryTxt1.Text = "品名"
                QryTxt2.Text = "卡號"
                QryTxt3.Text = "品號"
            Case "U53"
                Me.Text = "廠商開窗查詢"
                QryTxt1.Text = "廠商名稱"
                QryTxt2.Text = "廠商代號"
                QryTxt3.Text = "廠商簡稱"
            Case Else
                Me.Text = ""
        End Select

        ' Defaults to "N", so the form reports "Y" only when it is closed through btnY.
        YN.Text = "N"
        ' The table style is created before the first bind so the columns are styled from the
        ' start.
        CreateGrid()

        RefreshGrid(True)
        QryValue1.Focus()
    End Sub

    Private Sub btnY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnY.Click
        YN.Text = "Y"
        Me.Close()
    End Sub

    Private Sub btnN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnN.Click
        YN.Text = "N"
        Me.Close()

    End Sub
    ''' <summary>
    ''' The loops do not stop at the first match, so the last input method with that name wins.
    ''' Fields set to 注音 hide the panel first; handwriting fields select the method and then show
    ''' the panel.
    ''' </summary>
    Private Sub QryValue_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles QryValue1.GotFocus, QryValue2.GotFocus, QryValue3.GotFocus
        Dim i As Microsoft.WindowsCE.Forms.InputMethod

        Select Case Key.Text
            ' For U52, the name box gets handwriting and the card and item number boxes get 注音
            ' with the panel hidden.
            Case "U52"
                Select Case CType(sender, TextBox).Name
                    Case QryValue2.Name, QryValue3.Name
                        InputPanel1.Enabled = False
                        For Each i In InputPanel1.InputMethods
                            If i.Name = "注音" Then
                                InputPanel1.CurrentInputMethod = i
                            End If
                        Next
                    Case QryValue1.Name
                        For Each i In InputPanel1.InputMethods
                            If i.Name = "全螢幕手寫" Then
                                InputPanel1.CurrentInputMethod = i
                            End If
                        Next
                        InputPanel1.Enabled = True
                End Select
            ' For U53, only the code box gets 注音 with the panel hidden, while the name and short
            ' name boxes get handwriting.
            Case "U53"
                Select Case CType(sender, TextBox).Name
                    Case QryValue2.Name
                        InputPanel1.Enabled = False
                        For Each i In InputPanel1.InputMethods
                            If i.Name = "注音" Then
                                InputPanel1.CurrentInputMethod = i
                            End If
                        Next
                    Case QryValue1.Name, QryValue3.Name
                        For Each i In InputPanel1.InputMethods
                            If i.Name = "全螢幕手寫" Then
                                InputPanel1.CurrentInputMethod = i
                            End If
                        Next
                        InputPanel1.Enabled = True
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' On leaving any search box, hides the panel and restores 注音 unless 注音 is already current, in
    ''' which case the panel's state is left as it is.
    ''' </summary>
    Private Sub ResetInputMethod(ByVal sender As Object, ByVal e As EventArgs) Handles QryValue1.LostFocus, QryValue2.LostFocus, QryValue3.LostFocus
        Dim i As Microsoft.WindowsCE.Forms.InputMethod
        If InputPanel1.CurrentInputMethod.Name = "注音" Then
            Exit Sub
        End If
        InputPanel1.Enabled = False
        For Each i In InputPanel1.InputMethods
            If i.Name = "注音" Then
                InputPanel1.CurrentInputMethod = i
            End If
        Next
    End Sub
#End Region
End Class
