<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DalnelioPrint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DalnelioPrint))
        Me.PageSetupDlg = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDlg = New System.Windows.Forms.PrintPreviewDialog()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.OpenFileDlg = New System.Windows.Forms.OpenFileDialog()
        Me.PrintDlg = New System.Windows.Forms.PrintDialog()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.LblCurrPage = New System.Windows.Forms.Label()
        Me.TextBoxPageNum = New System.Windows.Forms.TextBox()
        Me.Tim = New System.Windows.Forms.Timer(Me.components)
        Me.PageManager = New AxFILESYSTEMLib.AxPageManager()
        CType(Me.PageManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintPreviewDlg
        '
        Me.PrintPreviewDlg.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDlg.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDlg.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDlg.Enabled = True
        Me.PrintPreviewDlg.Icon = CType(resources.GetObject("PrintPreviewDlg.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDlg.Name = "PrintPreviewDlg"
        Me.PrintPreviewDlg.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button3.Location = New System.Drawing.Point(0, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(55, 41)
        Me.Button3.TabIndex = 5
        Me.Button3.Text = "&Print..."
        Me.Button3.UseVisualStyleBackColor = False
        '
        'OpenFileDlg
        '
        Me.OpenFileDlg.FileName = "OpenFileDlg"
        '
        'PrintDlg
        '
        Me.PrintDlg.UseEXDialog = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button2.Location = New System.Drawing.Point(219, 532)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(55, 39)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "<<"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button4.Location = New System.Drawing.Point(348, 532)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(55, 39)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = ">>"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'LblCurrPage
        '
        Me.LblCurrPage.AutoSize = True
        Me.LblCurrPage.BackColor = System.Drawing.Color.Gainsboro
        Me.LblCurrPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCurrPage.Location = New System.Drawing.Point(313, 553)
        Me.LblCurrPage.Name = "LblCurrPage"
        Me.LblCurrPage.Size = New System.Drawing.Size(17, 18)
        Me.LblCurrPage.TabIndex = 8
        Me.LblCurrPage.Text = "0"
        '
        'TextBoxPageNum
        '
        Me.TextBoxPageNum.BackColor = System.Drawing.Color.Gainsboro
        Me.TextBoxPageNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPageNum.Location = New System.Drawing.Point(280, 551)
        Me.TextBoxPageNum.Name = "TextBoxPageNum"
        Me.TextBoxPageNum.Size = New System.Drawing.Size(28, 20)
        Me.TextBoxPageNum.TabIndex = 9
        '
        'PageManager
        '
        Me.PageManager.Enabled = True
        Me.PageManager.Location = New System.Drawing.Point(0, 0)
        Me.PageManager.Name = "PageManager"
        Me.PageManager.OcxState = CType(resources.GetObject("PageManager.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PageManager.Size = New System.Drawing.Size(100, 50)
        Me.PageManager.TabIndex = 0
        '
        'DalnelioPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(623, 571)
        Me.Controls.Add(Me.PageManager)
        Me.Controls.Add(Me.TextBoxPageNum)
        Me.Controls.Add(Me.LblCurrPage)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = My.Resources.Resources.AppIcon
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MinimumSize = New System.Drawing.Size(300, 120)
        Me.Name = "DalnelioPrint"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Afdrukken KES bestanden"
        CType(Me.PageManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PageSetupDlg As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDlg As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PrintDlg As System.Windows.Forms.PrintDialog
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents LblCurrPage As System.Windows.Forms.Label
    Friend WithEvents TextBoxPageNum As System.Windows.Forms.TextBox
    Friend WithEvents Tim As System.Windows.Forms.Timer
    Public WithEvents PageManager As AxFILESYSTEMLib.AxPageManager
End Class
