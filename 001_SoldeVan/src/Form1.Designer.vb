<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.c1 = New System.Windows.Forms.OpenFileDialog()
        Me.txtResults = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer7 = New System.Windows.Forms.Timer(Me.components)
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Timer8 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer9 = New System.Windows.Forms.Timer(Me.components)
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Timer10 = New System.Windows.Forms.Timer(Me.components)
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer11 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer12 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer13 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer14 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer15 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer16 = New System.Windows.Forms.Timer(Me.components)
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Timer17 = New System.Windows.Forms.Timer(Me.components)
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Timer18 = New System.Windows.Forms.Timer(Me.components)
        Me.Button27 = New System.Windows.Forms.Button()
        Me.Timer19 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer20 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer21 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer22 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer23 = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Copy1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Copy2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.O1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Timer24 = New System.Windows.Forms.Timer(Me.components)
        Me.Button31 = New System.Windows.Forms.Button()
        Me.Timer25 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer26 = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer27 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer28 = New System.Windows.Forms.Timer(Me.components)
        Me.Button35 = New System.Windows.Forms.Button()
        Me.Button36 = New System.Windows.Forms.Button()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.Button34 = New System.Windows.Forms.Button()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer29 = New System.Windows.Forms.Timer(Me.components)
        Me.Button37 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "SoldeVan"
        Me.NotifyIcon1.Visible = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(614, 490)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(114, 33)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'c1
        '
        Me.c1.FileName = "OpenFileDialog1"
        '
        'txtResults
        '
        Me.txtResults.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtResults.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtResults.ForeColor = System.Drawing.Color.Maroon
        Me.txtResults.Location = New System.Drawing.Point(-1, 559)
        Me.txtResults.Name = "txtResults"
        Me.txtResults.Size = New System.Drawing.Size(720, 22)
        Me.txtResults.TabIndex = 6
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 60000
        '
        'Button11
        '
        Me.Button11.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button11.Location = New System.Drawing.Point(610, 527)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(96, 25)
        Me.Button11.TabIndex = 12
        Me.Button11.Text = "OK"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 3000
        '
        'Timer3
        '
        Me.Timer3.Interval = 60000
        '
        'Timer4
        '
        Me.Timer4.Interval = 3000
        '
        'Timer5
        '
        Me.Timer5.Interval = 3000
        '
        'Timer6
        '
        Me.Timer6.Interval = 3000
        '
        'Timer7
        '
        Me.Timer7.Enabled = True
        Me.Timer7.Interval = 1000
        '
        'Button13
        '
        Me.Button13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Button13.Location = New System.Drawing.Point(432, 511)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(114, 70)
        Me.Button13.TabIndex = 14
        Me.Button13.Text = " ضبط الاعداد السنوى للبرنامج علي سيرفر lorrilio"
        Me.Button13.UseVisualStyleBackColor = True
        Me.Button13.Visible = False
        '
        'Timer8
        '
        Me.Timer8.Enabled = True
        Me.Timer8.Interval = 60000
        '
        'Timer9
        '
        Me.Timer9.Interval = 60000
        '
        'Button16
        '
        Me.Button16.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Button16.Location = New System.Drawing.Point(461, 486)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(114, 70)
        Me.Button16.TabIndex = 17
        Me.Button16.Text = " ضبط الاعداد السنوى للبرنامج علي سيرفر lorrilio"
        Me.Button16.UseVisualStyleBackColor = True
        Me.Button16.Visible = False
        '
        'Timer10
        '
        Me.Timer10.Enabled = True
        Me.Timer10.Interval = 60000
        '
        'Button17
        '
        Me.Button17.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Bold)
        Me.Button17.Location = New System.Drawing.Point(610, 473)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(96, 26)
        Me.Button17.TabIndex = 18
        Me.Button17.Text = "Customer Data"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Maroon
        Me.Label1.Location = New System.Drawing.Point(388, 559)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(331, 22)
        Me.Label1.TabIndex = 19
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Timer11
        '
        Me.Timer11.Enabled = True
        Me.Timer11.Interval = 10000
        '
        'Timer12
        '
        Me.Timer12.Interval = 3000
        '
        'Timer13
        '
        Me.Timer13.Enabled = True
        Me.Timer13.Interval = 60000
        '
        'Timer14
        '
        Me.Timer14.Interval = 60000
        '
        'Timer15
        '
        Me.Timer15.Enabled = True
        Me.Timer15.Interval = 60000
        '
        'Timer16
        '
        Me.Timer16.Interval = 3000
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(306, 530)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(57, 22)
        Me.Button25.TabIndex = 27
        Me.Button25.Text = "Button25"
        Me.Button25.UseVisualStyleBackColor = True
        Me.Button25.Visible = False
        '
        'Timer17
        '
        Me.Timer17.Interval = 5000
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(369, 530)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(57, 22)
        Me.Button26.TabIndex = 28
        Me.Button26.Text = "Button26"
        Me.Button26.UseVisualStyleBackColor = True
        Me.Button26.Visible = False
        '
        'Timer18
        '
        Me.Timer18.Enabled = True
        Me.Timer18.Interval = 60000
        '
        'Button27
        '
        Me.Button27.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Bold)
        Me.Button27.Location = New System.Drawing.Point(610, 499)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(96, 26)
        Me.Button27.TabIndex = 29
        Me.Button27.Text = "Printer Refrish"
        Me.Button27.UseVisualStyleBackColor = True
        '
        'Timer19
        '
        Me.Timer19.Interval = 3000
        '
        'Timer20
        '
        Me.Timer20.Interval = 3000
        '
        'Timer21
        '
        Me.Timer21.Enabled = True
        Me.Timer21.Interval = 60000
        '
        'Timer22
        '
        Me.Timer22.Enabled = True
        Me.Timer22.Interval = 60000
        '
        'Timer23
        '
        Me.Timer23.Interval = 10000
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Copy1ToolStripMenuItem, Me.Copy2ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(270, 56)
        '
        'Copy1ToolStripMenuItem
        '
        Me.Copy1ToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Copy1ToolStripMenuItem.Name = "Copy1ToolStripMenuItem"
        Me.Copy1ToolStripMenuItem.Size = New System.Drawing.Size(269, 26)
        Me.Copy1ToolStripMenuItem.Text = "Copy normal update URL"
        '
        'Copy2ToolStripMenuItem
        '
        Me.Copy2ToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Copy2ToolStripMenuItem.Name = "Copy2ToolStripMenuItem"
        Me.Copy2ToolStripMenuItem.Size = New System.Drawing.Size(269, 26)
        Me.Copy2ToolStripMenuItem.Text = "Copy  special update URL"
        '
        'O1
        '
        Me.O1.FileName = "OpenFileDialog1"
        '
        'Button29
        '
        Me.Button29.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button29.Location = New System.Drawing.Point(610, 447)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(96, 26)
        Me.Button29.TabIndex = 31
        Me.Button29.Text = "Program Set "
        Me.Button29.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(459, 30)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(458, 26)
        Me.ToolStripMenuItem1.Text = "Copy CyriDor Online Chat Facebook Account"
        '
        'Button30
        '
        Me.Button30.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button30.Location = New System.Drawing.Point(610, 422)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(96, 26)
        Me.Button30.TabIndex = 32
        Me.Button30.Text = "Utility Update"
        Me.Button30.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(40, 535)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(194, 20)
        Me.TextBox1.TabIndex = 33
        Me.TextBox1.Visible = False
        '
        'Timer24
        '
        Me.Timer24.Interval = 6000
        '
        'Button31
        '
        Me.Button31.Location = New System.Drawing.Point(243, 530)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(57, 22)
        Me.Button31.TabIndex = 34
        Me.Button31.Text = "Button31"
        Me.Button31.UseVisualStyleBackColor = True
        Me.Button31.Visible = False
        '
        'Timer25
        '
        Me.Timer25.Enabled = True
        Me.Timer25.Interval = 60000
        '
        'Timer26
        '
        Me.Timer26.Interval = 3000
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Maroon
        Me.Label2.Location = New System.Drawing.Point(316, 559)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 22)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "2024"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Timer27
        '
        Me.Timer27.Enabled = True
        Me.Timer27.Interval = 60000
        '
        'Timer28
        '
        Me.Timer28.Interval = 3000
        '
        'Button35
        '
        Me.Button35.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button35.Location = New System.Drawing.Point(489, 427)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(96, 26)
        Me.Button35.TabIndex = 39
        Me.Button35.Text = "Restart Utility"
        Me.Button35.UseVisualStyleBackColor = True
        '
        'Button36
        '
        Me.Button36.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Button36.Image = My.Resources.Resources.icons8_service_48
        Me.Button36.Location = New System.Drawing.Point(369, 426)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(98, 110)
        Me.Button36.TabIndex = 40
        Me.Button36.Text = "Solrilio Services"
        Me.Button36.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button36.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button36.UseVisualStyleBackColor = True
        '
        'Button33
        '
        Me.Button33.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button33.Image = My.Resources.Resources.iconfinder_desktop_computer_45448__2_
        Me.Button33.Location = New System.Drawing.Point(12, 311)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(98, 109)
        Me.Button33.TabIndex = 37
        Me.Button33.Text = "Config RTP"
        Me.Button33.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button33.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button33.UseVisualStyleBackColor = True
        '
        'Button34
        '
        Me.Button34.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button34.Image = My.Resources.Resources._3522154_business_finance_meter_performance_speed_icon
        Me.Button34.Location = New System.Drawing.Point(251, 427)
        Me.Button34.Name = "Button34"
        Me.Button34.Size = New System.Drawing.Size(98, 110)
        Me.Button34.TabIndex = 38
        Me.Button34.Text = "Net Speed"
        Me.Button34.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button34.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button34.UseVisualStyleBackColor = True
        '
        'Button32
        '
        Me.Button32.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button32.Image = My.Resources.Resources._60861_social_windows_icon
        Me.Button32.Location = New System.Drawing.Point(610, 311)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(98, 109)
        Me.Button32.TabIndex = 35
        Me.Button32.Text = "Stop Windows Update"
        Me.Button32.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button32.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button32.UseVisualStyleBackColor = True
        '
        'Button28
        '
        Me.Button28.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button28.Image = My.Resources.Resources.iconfinder_Paul_26_2534303__1_
        Me.Button28.Location = New System.Drawing.Point(610, 199)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(98, 109)
        Me.Button28.TabIndex = 30
        Me.Button28.Text = "Send Logs"
        Me.Button28.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button28.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button28.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Button23.Image = My.Resources.Resources.if_food_drink_cocktail_wine_glass_outing_drink_glyph_7633121
        Me.Button23.Location = New System.Drawing.Point(487, 199)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(98, 109)
        Me.Button23.TabIndex = 25
        Me.Button23.Text = "Try"
        Me.Button23.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button23.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button24.Image = My.Resources.Resources.iconfinder_barcode_40683
        Me.Button24.Location = New System.Drawing.Point(369, 311)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(98, 109)
        Me.Button24.TabIndex = 26
        Me.Button24.Text = "download barcode database"
        Me.Button24.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button24.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button24.UseVisualStyleBackColor = True
        '
        'Button19
        '
        Me.Button19.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button19.Image = My.Resources.Resources.iconfinder_mail_inbox_45445__1_
        Me.Button19.Location = New System.Drawing.Point(369, 84)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(98, 109)
        Me.Button19.TabIndex = 21
        Me.Button19.Text = "My Inbox"
        Me.Button19.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button19.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Button21.Image = My.Resources.Resources.iconfinder_Apple_Messages_2697657__1_
        Me.Button21.Location = New System.Drawing.Point(487, 84)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(98, 109)
        Me.Button21.TabIndex = 23
        Me.Button21.Text = "Special Message"
        Me.Button21.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button21.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button22
        '
        Me.Button22.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button22.Image = My.Resources.Resources.iconfinder_pay_pall_social_media_logo_2215355
        Me.Button22.Location = New System.Drawing.Point(132, 426)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(98, 110)
        Me.Button22.TabIndex = 24
        Me.Button22.Text = "Pay"
        Me.Button22.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button22.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button18.Image = My.Resources.Resources.iconfinder_Send_27878
        Me.Button18.Location = New System.Drawing.Point(251, 311)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(98, 109)
        Me.Button18.TabIndex = 20
        Me.Button18.Text = "Send us remot"
        Me.Button18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button18.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button20.Image = My.Resources.Resources._7549945_messenger_chat_message_mail_email_icon
        Me.Button20.Location = New System.Drawing.Point(487, 311)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(98, 109)
        Me.Button20.TabIndex = 22
        Me.Button20.Text = "Online Chat"
        Me.Button20.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button20.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button15.Image = My.Resources.Resources.iconfinder_desktop_computer_45448__2_
        Me.Button15.Location = New System.Drawing.Point(132, 311)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(98, 109)
        Me.Button15.TabIndex = 16
        Me.Button15.Text = "Log in my prog RTP Service"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button15.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Button12.Image = My.Resources.Resources.if_human_folder_locked_25163
        Me.Button12.Location = New System.Drawing.Point(547, 320)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(98, 109)
        Me.Button12.TabIndex = 13
        Me.Button12.Text = "Temp. Activate"
        Me.Button12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button12.UseVisualStyleBackColor = True
        Me.Button12.Visible = False
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Button9.Image = My.Resources.Resources.if_button_blue_repeat_40719
        Me.Button9.Location = New System.Drawing.Point(251, 199)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(98, 109)
        Me.Button9.TabIndex = 9
        Me.Button9.Text = "Update"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Button10.Image = My.Resources.Resources.if_security_unlock_48800
        Me.Button10.Location = New System.Drawing.Point(369, 199)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(98, 109)
        Me.Button10.TabIndex = 10
        Me.Button10.Text = "Activate"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button14.Image = My.Resources.Resources.iconfinder_Caucasian_boss_1315111
        Me.Button14.Location = New System.Drawing.Point(14, 426)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(98, 109)
        Me.Button14.TabIndex = 15
        Me.Button14.Text = "Config Server IP"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button14.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button4.Image = My.Resources.Resources.if_youtube_square_color_107040__1_
        Me.Button4.Location = New System.Drawing.Point(251, 84)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(98, 109)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "YouTube"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button3.Image = My.Resources.Resources.if_facebook_410527__2_
        Me.Button3.Location = New System.Drawing.Point(132, 84)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(98, 109)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Facbook"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button7.Image = My.Resources.Resources.if_cloud_328020
        Me.Button7.Location = New System.Drawing.Point(190, 490)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(98, 111)
        Me.Button7.TabIndex = 7
        Me.Button7.Text = "Solrilio Bacup For Free"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Button8.Image = My.Resources.Resources.if_Help_Circle_Blue_34225
        Me.Button8.Location = New System.Drawing.Point(12, 199)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(98, 109)
        Me.Button8.TabIndex = 8
        Me.Button8.Text = "Help File"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Button6.Image = My.Resources.Resources.if_email_envelope_letter_mail_message__90_885678
        Me.Button6.Location = New System.Drawing.Point(610, 84)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(98, 109)
        Me.Button6.TabIndex = 5
        Me.Button6.Text = "Gneral Message"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button5.Image = My.Resources.Resources.iconfinder_system_log_out_23618
        Me.Button5.Location = New System.Drawing.Point(132, 199)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(98, 109)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "special Update"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button2.Image = My.Resources.Resources.if_browser_2581820
        Me.Button2.Location = New System.Drawing.Point(12, 84)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(98, 109)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Website"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.SoldeVanFinal2
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(721, 603)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'Timer29
        '
        Me.Timer29.Enabled = True
        Me.Timer29.Interval = 60000
        '
        'Button37
        '
        Me.Button37.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Button37.Location = New System.Drawing.Point(489, 454)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(96, 26)
        Me.Button37.TabIndex = 41
        Me.Button37.Text = "Tax v sitting"
        Me.Button37.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(720, 603)
        Me.Controls.Add(Me.Button37)
        Me.Controls.Add(Me.Button36)
        Me.Controls.Add(Me.Button35)
        Me.Controls.Add(Me.Button33)
        Me.Controls.Add(Me.Button31)
        Me.Controls.Add(Me.Button34)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button32)
        Me.Controls.Add(Me.Button30)
        Me.Controls.Add(Me.Button25)
        Me.Controls.Add(Me.Button28)
        Me.Controls.Add(Me.Button26)
        Me.Controls.Add(Me.Button29)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.Button24)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Button21)
        Me.Controls.Add(Me.Button27)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button22)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.txtResults)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SoldeVan"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents c1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtResults As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents Timer7 As System.Windows.Forms.Timer
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents Timer9 As System.Windows.Forms.Timer
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Timer10 As System.Windows.Forms.Timer
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer11 As System.Windows.Forms.Timer
    Friend WithEvents Timer12 As System.Windows.Forms.Timer
    Friend WithEvents Timer13 As System.Windows.Forms.Timer
    Friend WithEvents Timer14 As System.Windows.Forms.Timer
    Friend WithEvents Timer15 As System.Windows.Forms.Timer
    Friend WithEvents Timer16 As System.Windows.Forms.Timer
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Timer17 As System.Windows.Forms.Timer
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Timer18 As System.Windows.Forms.Timer
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Timer19 As System.Windows.Forms.Timer
    Friend WithEvents Timer20 As System.Windows.Forms.Timer
    Friend WithEvents Timer21 As System.Windows.Forms.Timer
    Friend WithEvents Timer22 As System.Windows.Forms.Timer
    Friend WithEvents Timer23 As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Copy1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Copy2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents O1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Timer24 As System.Windows.Forms.Timer
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Timer25 As System.Windows.Forms.Timer
    Friend WithEvents Timer26 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timer27 As System.Windows.Forms.Timer
    Friend WithEvents Timer28 As System.Windows.Forms.Timer
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer29 As System.Windows.Forms.Timer
    Friend WithEvents Button37 As System.Windows.Forms.Button
End Class
