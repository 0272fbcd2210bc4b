<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar()
        Me.lvOut = New System.Windows.Forms.ListView()
        Me.lvIn = New System.Windows.Forms.ListView()
        Me.lvDen = New System.Windows.Forms.ListView()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.cbKoTekiyo = New System.Windows.Forms.ComboBox()
        Me.txtKingaku = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.txtIn = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtOut = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtKei = New System.Windows.Forms.TextBox()
        Me.lblTargetTekiyo = New System.Windows.Forms.Label()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.list2_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.list1_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_end = New System.Windows.Forms.ToolStripMenuItem()
        Me.編集ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.user_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KamokutoolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DB_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help_ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtZenkuri = New System.Windows.Forms.TextBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.cboPerson = New System.Windows.Forms.ComboBox()
        Me.btn4waru = New System.Windows.Forms.Button()
        Me.btn4kakeru = New System.Windows.Forms.Button()
        Me.btn4hiku = New System.Windows.Forms.Button()
        Me.btn4tasu = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MonthCalendar1.Location = New System.Drawing.Point(18, 87)
        Me.MonthCalendar1.MaxSelectionCount = 1
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.TabIndex = 0
        '
        'lvOut
        '
        Me.lvOut.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lvOut.FullRowSelect = True
        Me.lvOut.HideSelection = False
        Me.lvOut.Location = New System.Drawing.Point(295, 202)
        Me.lvOut.MultiSelect = False
        Me.lvOut.Name = "lvOut"
        Me.lvOut.Size = New System.Drawing.Size(382, 454)
        Me.lvOut.TabIndex = 8
        Me.lvOut.UseCompatibleStateImageBehavior = False
        '
        'lvIn
        '
        Me.lvIn.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lvIn.FullRowSelect = True
        Me.lvIn.HideSelection = False
        Me.lvIn.Location = New System.Drawing.Point(295, 39)
        Me.lvIn.MultiSelect = False
        Me.lvIn.Name = "lvIn"
        Me.lvIn.Size = New System.Drawing.Size(382, 160)
        Me.lvIn.TabIndex = 7
        Me.lvIn.UseCompatibleStateImageBehavior = False
        '
        'lvDen
        '
        Me.lvDen.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lvDen.FullRowSelect = True
        Me.lvDen.HideSelection = False
        Me.lvDen.Location = New System.Drawing.Point(688, 39)
        Me.lvDen.MultiSelect = False
        Me.lvDen.Name = "lvDen"
        Me.lvDen.Size = New System.Drawing.Size(427, 263)
        Me.lvDen.TabIndex = 9
        Me.lvDen.UseCompatibleStateImageBehavior = False
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DateTimePicker1.Location = New System.Drawing.Point(687, 362)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(233, 25)
        Me.DateTimePicker1.TabIndex = 11
        '
        'cbKoTekiyo
        '
        Me.cbKoTekiyo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbKoTekiyo.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbKoTekiyo.FormattingEnabled = True
        Me.cbKoTekiyo.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.cbKoTekiyo.Location = New System.Drawing.Point(688, 391)
        Me.cbKoTekiyo.Name = "cbKoTekiyo"
        Me.cbKoTekiyo.Size = New System.Drawing.Size(233, 267)
        Me.cbKoTekiyo.TabIndex = 12
        '
        'txtKingaku
        '
        Me.txtKingaku.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtKingaku.Location = New System.Drawing.Point(928, 362)
        Me.txtKingaku.MaxLength = 9
        Me.txtKingaku.Name = "txtKingaku"
        Me.txtKingaku.Size = New System.Drawing.Size(149, 30)
        Me.txtKingaku.TabIndex = 13
        Me.txtKingaku.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(927, 525)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(60, 38)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button7.Location = New System.Drawing.Point(927, 607)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(190, 48)
        Me.Button7.TabIndex = 25
        Me.Button7.Text = "登録"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'txtIn
        '
        Me.txtIn.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtIn.Location = New System.Drawing.Point(130, 509)
        Me.txtIn.Name = "txtIn"
        Me.txtIn.Size = New System.Drawing.Size(157, 30)
        Me.txtIn.TabIndex = 4
        Me.txtIn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(18, 512)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 24)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "入金"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(18, 548)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 24)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "出金"
        '
        'txtOut
        '
        Me.txtOut.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOut.Location = New System.Drawing.Point(130, 545)
        Me.txtOut.Name = "txtOut"
        Me.txtOut.Size = New System.Drawing.Size(157, 30)
        Me.txtOut.TabIndex = 5
        Me.txtOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(18, 585)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 24)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "収支"
        '
        'txtKei
        '
        Me.txtKei.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtKei.Location = New System.Drawing.Point(130, 582)
        Me.txtKei.Name = "txtKei"
        Me.txtKei.Size = New System.Drawing.Size(157, 30)
        Me.txtKei.TabIndex = 6
        Me.txtKei.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTargetTekiyo
        '
        Me.lblTargetTekiyo.AutoSize = True
        Me.lblTargetTekiyo.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetTekiyo.Location = New System.Drawing.Point(683, 335)
        Me.lblTargetTekiyo.Name = "lblTargetTekiyo"
        Me.lblTargetTekiyo.Size = New System.Drawing.Size(106, 24)
        Me.lblTargetTekiyo.TabIndex = 31
        Me.lblTargetTekiyo.Text = "対象科目"
        '
        'Button13
        '
        Me.Button13.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button13.Location = New System.Drawing.Point(985, 308)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(128, 31)
        Me.Button13.TabIndex = 10
        Me.Button13.Text = "伝票削除"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.編集ToolStripMenuItem, Me.ヘルプToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1129, 31)
        Me.MenuStrip1.TabIndex = 33
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.list2_ToolStripMenuItem, Me.list1_ToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripSeparator1, Me.ToolStripMenuItem_end})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        Me.ファイルFToolStripMenuItem.Size = New System.Drawing.Size(82, 27)
        Me.ファイルFToolStripMenuItem.Text = "ファイル"
        '
        'list2_ToolStripMenuItem
        '
        Me.list2_ToolStripMenuItem.Name = "list2_ToolStripMenuItem"
        Me.list2_ToolStripMenuItem.Size = New System.Drawing.Size(185, 28)
        Me.list2_ToolStripMenuItem.Text = "月明細表"
        '
        'list1_ToolStripMenuItem
        '
        Me.list1_ToolStripMenuItem.Name = "list1_ToolStripMenuItem"
        Me.list1_ToolStripMenuItem.Size = New System.Drawing.Size(185, 28)
        Me.list1_ToolStripMenuItem.Text = "月別収支一覧表"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(182, 6)
        '
        'ToolStripMenuItem_end
        '
        Me.ToolStripMenuItem_end.Name = "ToolStripMenuItem_end"
        Me.ToolStripMenuItem_end.Size = New System.Drawing.Size(185, 28)
        Me.ToolStripMenuItem_end.Text = "家計簿終了"
        '
        '編集ToolStripMenuItem
        '
        Me.編集ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.user_ToolStripMenuItem, Me.KamokutoolStripMenuItem, Me.DB_ToolStripMenuItem})
        Me.編集ToolStripMenuItem.Name = "編集ToolStripMenuItem"
        Me.編集ToolStripMenuItem.Size = New System.Drawing.Size(52, 27)
        Me.編集ToolStripMenuItem.Text = "編集"
        '
        'user_ToolStripMenuItem
        '
        Me.user_ToolStripMenuItem.Name = "user_ToolStripMenuItem"
        Me.user_ToolStripMenuItem.Size = New System.Drawing.Size(170, 28)
        Me.user_ToolStripMenuItem.Text = "ユーザー管理"
        '
        'KamokutoolStripMenuItem
        '
        Me.KamokutoolStripMenuItem.Name = "KamokutoolStripMenuItem"
        Me.KamokutoolStripMenuItem.Size = New System.Drawing.Size(170, 28)
        Me.KamokutoolStripMenuItem.Text = "科目編集"
        '
        'DB_ToolStripMenuItem
        '
        Me.DB_ToolStripMenuItem.Name = "DB_ToolStripMenuItem"
        Me.DB_ToolStripMenuItem.Size = New System.Drawing.Size(170, 28)
        Me.DB_ToolStripMenuItem.Text = "DB環境設定"
        '
        'ヘルプToolStripMenuItem
        '
        Me.ヘルプToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Help_ToolStripMenuItem1, Me.VersionToolStripMenuItem})
        Me.ヘルプToolStripMenuItem.Name = "ヘルプToolStripMenuItem"
        Me.ヘルプToolStripMenuItem.Size = New System.Drawing.Size(67, 27)
        Me.ヘルプToolStripMenuItem.Text = "ヘルプ"
        '
        'Help_ToolStripMenuItem1
        '
        Me.Help_ToolStripMenuItem1.Name = "Help_ToolStripMenuItem1"
        Me.Help_ToolStripMenuItem1.Size = New System.Drawing.Size(185, 28)
        Me.Help_ToolStripMenuItem1.Text = "ヘルプ"
        '
        'VersionToolStripMenuItem
        '
        Me.VersionToolStripMenuItem.Name = "VersionToolStripMenuItem"
        Me.VersionToolStripMenuItem.Size = New System.Drawing.Size(185, 28)
        Me.VersionToolStripMenuItem.Text = "バージョン情報"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(18, 411)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 24)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "前月繰越"
        '
        'txtZenkuri
        '
        Me.txtZenkuri.Font = New System.Drawing.Font("MS UI Gothic", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtZenkuri.Location = New System.Drawing.Point(130, 408)
        Me.txtZenkuri.Name = "txtZenkuri"
        Me.txtZenkuri.Size = New System.Drawing.Size(157, 30)
        Me.txtZenkuri.TabIndex = 2
        Me.txtZenkuri.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button14
        '
        Me.Button14.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button14.Location = New System.Drawing.Point(130, 619)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(157, 32)
        Me.Button14.TabIndex = 3
        Me.Button14.Text = "今月収支記録"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button15.Location = New System.Drawing.Point(130, 444)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(157, 32)
        Me.Button15.TabIndex = 34
        Me.Button15.Text = "前月収支取込"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button2.Location = New System.Drawing.Point(992, 525)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(60, 38)
        Me.Button2.TabIndex = 35
        Me.Button2.Text = "2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button3.Location = New System.Drawing.Point(1056, 525)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(60, 38)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button4.Location = New System.Drawing.Point(1056, 484)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(60, 38)
        Me.Button4.TabIndex = 39
        Me.Button4.Text = "6"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button5.Location = New System.Drawing.Point(992, 484)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(60, 38)
        Me.Button5.TabIndex = 38
        Me.Button5.Text = "5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button8.Location = New System.Drawing.Point(927, 484)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(60, 38)
        Me.Button8.TabIndex = 37
        Me.Button8.Text = "4"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button9.Location = New System.Drawing.Point(1056, 443)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(60, 38)
        Me.Button9.TabIndex = 42
        Me.Button9.Text = "9"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button10.Location = New System.Drawing.Point(992, 443)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(60, 38)
        Me.Button10.TabIndex = 41
        Me.Button10.Text = "8"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button11.Location = New System.Drawing.Point(927, 443)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(60, 38)
        Me.Button11.TabIndex = 40
        Me.Button11.Text = "7"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button12.Location = New System.Drawing.Point(927, 565)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(60, 38)
        Me.Button12.TabIndex = 43
        Me.Button12.Text = "0"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button6.Location = New System.Drawing.Point(992, 565)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(60, 38)
        Me.Button6.TabIndex = 44
        Me.Button6.Text = "00"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button16.Location = New System.Drawing.Point(1056, 565)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(60, 38)
        Me.Button16.TabIndex = 45
        Me.Button16.Text = "←"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'cboPerson
        '
        Me.cboPerson.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPerson.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPerson.FormattingEnabled = True
        Me.cboPerson.Location = New System.Drawing.Point(18, 39)
        Me.cboPerson.Name = "cboPerson"
        Me.cboPerson.Size = New System.Drawing.Size(269, 28)
        Me.cboPerson.TabIndex = 46
        '
        'btn4waru
        '
        Me.btn4waru.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn4waru.Location = New System.Drawing.Point(926, 402)
        Me.btn4waru.Name = "btn4waru"
        Me.btn4waru.Size = New System.Drawing.Size(37, 36)
        Me.btn4waru.TabIndex = 47
        Me.btn4waru.Text = "÷"
        Me.btn4waru.UseVisualStyleBackColor = True
        '
        'btn4kakeru
        '
        Me.btn4kakeru.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn4kakeru.Location = New System.Drawing.Point(964, 402)
        Me.btn4kakeru.Name = "btn4kakeru"
        Me.btn4kakeru.Size = New System.Drawing.Size(37, 36)
        Me.btn4kakeru.TabIndex = 48
        Me.btn4kakeru.Text = "×"
        Me.btn4kakeru.UseVisualStyleBackColor = True
        '
        'btn4hiku
        '
        Me.btn4hiku.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn4hiku.Location = New System.Drawing.Point(1002, 402)
        Me.btn4hiku.Name = "btn4hiku"
        Me.btn4hiku.Size = New System.Drawing.Size(37, 36)
        Me.btn4hiku.TabIndex = 49
        Me.btn4hiku.Text = "－"
        Me.btn4hiku.UseVisualStyleBackColor = True
        '
        'btn4tasu
        '
        Me.btn4tasu.BackColor = System.Drawing.SystemColors.Control
        Me.btn4tasu.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn4tasu.Location = New System.Drawing.Point(1040, 402)
        Me.btn4tasu.Name = "btn4tasu"
        Me.btn4tasu.Size = New System.Drawing.Size(37, 36)
        Me.btn4tasu.TabIndex = 50
        Me.btn4tasu.Text = "＋"
        Me.btn4tasu.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.SystemColors.Control
        Me.Button17.Font = New System.Drawing.Font("MS UI Gothic", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button17.Location = New System.Drawing.Point(1078, 402)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(37, 36)
        Me.Button17.TabIndex = 51
        Me.Button17.Text = "＝"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'lbl4
        '
        Me.lbl4.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl4.ForeColor = System.Drawing.Color.Red
        Me.lbl4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl4.Location = New System.Drawing.Point(926, 342)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(191, 17)
        Me.lbl4.TabIndex = 52
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.SystemColors.Control
        Me.Button18.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button18.Location = New System.Drawing.Point(1079, 360)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(33, 33)
        Me.Button18.TabIndex = 53
        Me.Button18.Text = "税"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(185, 28)
        Me.ToolStripMenuItem1.Text = "請求書"
        '
        'Form1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1129, 673)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.lbl4)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.btn4tasu)
        Me.Controls.Add(Me.btn4hiku)
        Me.Controls.Add(Me.btn4kakeru)
        Me.Controls.Add(Me.btn4waru)
        Me.Controls.Add(Me.cboPerson)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtZenkuri)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.lblTargetTekiyo)
        Me.Controls.Add(Me.txtKei)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtOut)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtIn)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtKingaku)
        Me.Controls.Add(Me.cbKoTekiyo)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.lvDen)
        Me.Controls.Add(Me.lvIn)
        Me.Controls.Add(Me.lvOut)
        Me.Controls.Add(Me.MonthCalendar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "家計簿サーバー"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
    Friend WithEvents lvOut As System.Windows.Forms.ListView
    Friend WithEvents lvIn As System.Windows.Forms.ListView
    Friend WithEvents lvDen As System.Windows.Forms.ListView
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbKoTekiyo As System.Windows.Forms.ComboBox
    Friend WithEvents txtKingaku As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents txtIn As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtOut As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtKei As System.Windows.Forms.TextBox
    Friend WithEvents lblTargetTekiyo As System.Windows.Forms.Label
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_end As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 編集ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KamokutoolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtZenkuri As System.Windows.Forms.TextBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Help_ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents list1_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents list2_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents DB_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents cboPerson As System.Windows.Forms.ComboBox
    Friend WithEvents user_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn4waru As System.Windows.Forms.Button
    Friend WithEvents btn4kakeru As System.Windows.Forms.Button
    Friend WithEvents btn4hiku As System.Windows.Forms.Button
    Friend WithEvents btn4tasu As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem

End Class
