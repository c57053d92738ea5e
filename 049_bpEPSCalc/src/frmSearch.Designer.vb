<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
     Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearch))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.C1Button1 = New C1.Win.C1Input.C1Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.C1TextBox1 = New C1.Win.C1Input.C1TextBox
        Me.C1ComboBox2 = New C1.Win.C1Input.C1ComboBox
        Me.C1Label2 = New C1.Win.C1Input.C1Label
        Me.C1Label1 = New C1.Win.C1Input.C1Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.C1CheckBox4 = New C1.Win.C1Input.C1CheckBox
        Me.C1CheckBox3 = New C1.Win.C1Input.C1CheckBox
        Me.C1CheckBox2 = New C1.Win.C1Input.C1CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.C1Button1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1ComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.C1CheckBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CheckBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CheckBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(479, 269)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.C1Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 227)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(473, 39)
        Me.Panel1.TabIndex = 0
        '
        'C1Button1
        '
        Me.C1Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.C1Button1.Location = New System.Drawing.Point(288, 7)
        Me.C1Button1.Name = "C1Button1"
        Me.C1Button1.Size = New System.Drawing.Size(176, 23)
        Me.C1Button1.TabIndex = 0
        Me.C1Button1.Text = "Weitersuchen"
        Me.C1Button1.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.C1TextBox1)
        Me.Panel2.Controls.Add(Me.C1ComboBox2)
        Me.Panel2.Controls.Add(Me.C1Label2)
        Me.Panel2.Controls.Add(Me.C1Label1)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(473, 218)
        Me.Panel2.TabIndex = 1
        '
        'C1TextBox1
        '
        Me.C1TextBox1.Location = New System.Drawing.Point(22, 40)
        Me.C1TextBox1.Name = "C1TextBox1"
        Me.C1TextBox1.Size = New System.Drawing.Size(414, 18)
        Me.C1TextBox1.TabIndex = 3
        Me.C1TextBox1.Tag = Nothing
        '
        'C1ComboBox2
        '
        Me.C1ComboBox2.AllowSpinLoop = False
        Me.C1ComboBox2.GapHeight = 0
        Me.C1ComboBox2.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.C1ComboBox2.ItemsDisplayMember = ""
        Me.C1ComboBox2.ItemsValueMember = ""
        Me.C1ComboBox2.Location = New System.Drawing.Point(21, 79)
        Me.C1ComboBox2.Name = "C1ComboBox2"
        Me.C1ComboBox2.Size = New System.Drawing.Size(415, 18)
        Me.C1ComboBox2.TabIndex = 2
        Me.C1ComboBox2.Tag = Nothing
        '
        'C1Label2
        '
        Me.C1Label2.AutoSize = True
        Me.C1Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1Label2.Location = New System.Drawing.Point(21, 63)
        Me.C1Label2.Name = "C1Label2"
        Me.C1Label2.Size = New System.Drawing.Size(52, 13)
        Me.C1Label2.TabIndex = 1
        Me.C1Label2.Tag = Nothing
        Me.C1Label2.Value = "Suche in:"
        '
        'C1Label1
        '
        Me.C1Label1.AutoSize = True
        Me.C1Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1Label1.Location = New System.Drawing.Point(21, 21)
        Me.C1Label1.Name = "C1Label1"
        Me.C1Label1.Size = New System.Drawing.Size(52, 13)
        Me.C1Label1.TabIndex = 1
        Me.C1Label1.Tag = Nothing
        Me.C1Label1.Value = "Suche nach:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.C1CheckBox4)
        Me.GroupBox1.Controls.Add(Me.C1CheckBox3)
        Me.GroupBox1.Controls.Add(Me.C1CheckBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 113)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(415, 80)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Suchoptionen"
        '
        'C1CheckBox4
        '
        Me.C1CheckBox4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1CheckBox4.Location = New System.Drawing.Point(18, 58)
        Me.C1CheckBox4.Name = "C1CheckBox4"
        Me.C1CheckBox4.Size = New System.Drawing.Size(237, 16)
        Me.C1CheckBox4.TabIndex = 2
        Me.C1CheckBox4.Text = "Suchrichtung nach oben"
        Me.C1CheckBox4.UseVisualStyleBackColor = True
        Me.C1CheckBox4.Value = Nothing
        '
        'C1CheckBox3
        '
        Me.C1CheckBox3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1CheckBox3.Location = New System.Drawing.Point(18, 40)
        Me.C1CheckBox3.Name = "C1CheckBox3"
        Me.C1CheckBox3.Size = New System.Drawing.Size(237, 16)
        Me.C1CheckBox3.TabIndex = 1
        Me.C1CheckBox3.Text = "Nur ganzes Wort suchen"
        Me.C1CheckBox3.UseVisualStyleBackColor = True
        Me.C1CheckBox3.Value = Nothing
        '
        'C1CheckBox2
        '
        Me.C1CheckBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1CheckBox2.Location = New System.Drawing.Point(18, 23)
        Me.C1CheckBox2.Name = "C1CheckBox2"
        Me.C1CheckBox2.Size = New System.Drawing.Size(237, 15)
        Me.C1CheckBox2.TabIndex = 1
        Me.C1CheckBox2.Text = "Groß-/Kleinschreibung beachten"
        Me.C1CheckBox2.UseVisualStyleBackColor = True
        Me.C1CheckBox2.Value = Nothing
        '
        'frmSearch
        '
        Me.AcceptButton = Me.C1Button1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 269)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmSearch"
        Me.Text = "Suchen"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.C1Button1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1ComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Label1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.C1CheckBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CheckBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CheckBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents C1Button1 As C1.Win.C1Input.C1Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents C1ComboBox2 As C1.Win.C1Input.C1ComboBox
    Friend WithEvents C1Label2 As C1.Win.C1Input.C1Label
    Friend WithEvents C1Label1 As C1.Win.C1Input.C1Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents C1CheckBox4 As C1.Win.C1Input.C1CheckBox
    Friend WithEvents C1CheckBox3 As C1.Win.C1Input.C1CheckBox
    Friend WithEvents C1CheckBox2 As C1.Win.C1Input.C1CheckBox
    Friend WithEvents C1TextBox1 As C1.Win.C1Input.C1TextBox
End Class
