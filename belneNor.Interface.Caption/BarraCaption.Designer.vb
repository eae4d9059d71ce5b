<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BarraCaption
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BarraCaption))
        Me.picIcone = New System.Windows.Forms.PictureBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.btnMinimizar = New belneNor.[Interface].Caption.botImagem()
        Me.btnClose = New belneNor.[Interface].Caption.botImagem()
        Me.chkOnTop = New belneNor.[Interface].Check.ucCheckBox()
        Me.lblOnTop = New System.Windows.Forms.Label()
        CType(Me.picIcone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picIcone
        '
        Me.picIcone.BackColor = System.Drawing.Color.Transparent
        Me.picIcone.BackgroundImage = CType(resources.GetObject("picIcone.BackgroundImage"), System.Drawing.Image)
        Me.picIcone.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picIcone.Location = New System.Drawing.Point(3, 2)
        Me.picIcone.Name = "picIcone"
        Me.picIcone.Size = New System.Drawing.Size(26, 28)
        Me.picIcone.TabIndex = 2
        Me.picIcone.TabStop = False
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblCaption.Font = New System.Drawing.Font("Times New Roman", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.ForeColor = System.Drawing.Color.White
        Me.lblCaption.Location = New System.Drawing.Point(34, 7)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(57, 18)
        Me.lblCaption.TabIndex = 3
        Me.lblCaption.Text = "Caption"
        '
        'btnMinimizar
        '
        Me.btnMinimizar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMinimizar.BackColor = System.Drawing.Color.Transparent
        Me.btnMinimizar.BackgroundImage = CType(resources.GetObject("btnMinimizar.BackgroundImage"), System.Drawing.Image)
        Me.btnMinimizar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnMinimizar.ImagemDown = Nothing
        Me.btnMinimizar.ImagemUP = Nothing
        Me.btnMinimizar.Location = New System.Drawing.Point(312, 7)
        Me.btnMinimizar.Name = "btnMinimizar"
        Me.btnMinimizar.Size = New System.Drawing.Size(20, 20)
        Me.btnMinimizar.TabIndex = 1
        Me.btnMinimizar.Tag = "Min"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.BackgroundImage = CType(resources.GetObject("btnClose.BackgroundImage"), System.Drawing.Image)
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnClose.ImagemDown = Nothing
        Me.btnClose.ImagemUP = Nothing
        Me.btnClose.Location = New System.Drawing.Point(338, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(20, 20)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Tag = "Close"
        '
        'chkOnTop
        '
        Me.chkOnTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkOnTop.BackColor = System.Drawing.Color.Transparent
        Me.chkOnTop.BackgroundImage = CType(resources.GetObject("chkOnTop.BackgroundImage"), System.Drawing.Image)
        Me.chkOnTop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.chkOnTop.Checked = False
        Me.chkOnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chkOnTop.ImagemOFF = CType(resources.GetObject("chkOnTop.ImagemOFF"), System.Drawing.Image)
        Me.chkOnTop.ImagemON = CType(resources.GetObject("chkOnTop.ImagemON"), System.Drawing.Image)
        Me.chkOnTop.ImagemPress = CType(resources.GetObject("chkOnTop.ImagemPress"), System.Drawing.Image)
        Me.chkOnTop.Location = New System.Drawing.Point(271, 7)
        Me.chkOnTop.Name = "chkOnTop"
        Me.chkOnTop.RadioButton = False
        Me.chkOnTop.Size = New System.Drawing.Size(33, 20)
        Me.chkOnTop.TabIndex = 5
        '
        'lblOnTop
        '
        Me.lblOnTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOnTop.AutoSize = True
        Me.lblOnTop.BackColor = System.Drawing.Color.Transparent
        Me.lblOnTop.Font = New System.Drawing.Font("Times New Roman", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.lblOnTop.ForeColor = System.Drawing.Color.White
        Me.lblOnTop.Location = New System.Drawing.Point(223, 9)
        Me.lblOnTop.Name = "lblOnTop"
        Me.lblOnTop.Size = New System.Drawing.Size(44, 15)
        Me.lblOnTop.TabIndex = 6
        Me.lblOnTop.Text = "On Top"
        '
        'BarraCaption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Controls.Add(Me.lblOnTop)
        Me.Controls.Add(Me.chkOnTop)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.picIcone)
        Me.Controls.Add(Me.btnMinimizar)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "BarraCaption"
        Me.Size = New System.Drawing.Size(367, 32)
        CType(Me.picIcone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As botImagem
    Friend WithEvents btnMinimizar As botImagem
    Friend WithEvents picIcone As PictureBox
    Friend WithEvents lblCaption As Label
    Friend WithEvents chkOnTop As belneNor.[Interface].Check.ucCheckBox
    Friend WithEvents lblOnTop As Label
End Class
