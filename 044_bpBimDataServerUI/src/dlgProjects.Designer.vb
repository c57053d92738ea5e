<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgProjects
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgProjects))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.C1TextBox1 = New C1.Win.C1Input.C1TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.C1BtnCancel = New C1.Win.C1Input.C1Button
        Me.C1BtnOK = New C1.Win.C1Input.C1Button
        Me.C1FgProjects = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.C1BtnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1BtnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1FgProjects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.C1FgProjects, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(879, 316)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.C1TextBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(879, 40)
        Me.Panel1.TabIndex = 0
        '
        'C1TextBox1
        '
        Me.C1TextBox1.Location = New System.Drawing.Point(17, 10)
        Me.C1TextBox1.Name = "C1TextBox1"
        Me.C1TextBox1.Size = New System.Drawing.Size(260, 18)
        Me.C1TextBox1.TabIndex = 0
        Me.C1TextBox1.Tag = Nothing
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.C1BtnCancel)
        Me.Panel2.Controls.Add(Me.C1BtnOK)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 276)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(879, 40)
        Me.Panel2.TabIndex = 1
        '
        'C1BtnCancel
        '
        Me.C1BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1BtnCancel.AutoSize = True
        Me.C1BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.C1BtnCancel.Location = New System.Drawing.Point(787, 8)
        Me.C1BtnCancel.Name = "C1BtnCancel"
        Me.C1BtnCancel.Size = New System.Drawing.Size(83, 23)
        Me.C1BtnCancel.TabIndex = 0
        Me.C1BtnCancel.Text = "Abbruch"
        Me.C1BtnCancel.UseVisualStyleBackColor = True
        '
        'C1BtnOK
        '
        Me.C1BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1BtnOK.AutoSize = True
        Me.C1BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.C1BtnOK.Location = New System.Drawing.Point(694, 8)
        Me.C1BtnOK.Name = "C1BtnOK"
        Me.C1BtnOK.Size = New System.Drawing.Size(83, 23)
        Me.C1BtnOK.TabIndex = 0
        Me.C1BtnOK.Text = "OK"
        Me.C1BtnOK.UseVisualStyleBackColor = True
        '
        'C1FgProjects
        '
        Me.C1FgProjects.AllowEditing = False
        Me.C1FgProjects.AllowFiltering = True
        Me.C1FgProjects.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
        Me.C1FgProjects.ColumnInfo = resources.GetString("C1FgProjects.ColumnInfo")
        Me.C1FgProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1FgProjects.EditOptions = C1.Win.C1FlexGrid.EditFlags.None
        Me.C1FgProjects.ExtendLastCol = True
        Me.C1FgProjects.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.C1FgProjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1FgProjects.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.C1FgProjects.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.C1FgProjects.Location = New System.Drawing.Point(3, 43)
        Me.C1FgProjects.Name = "C1FgProjects"
        Me.C1FgProjects.Rows.Count = 4
        Me.C1FgProjects.Rows.DefaultSize = 19
        Me.C1FgProjects.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.C1FgProjects.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.C1FgProjects.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
        Me.C1FgProjects.ShowCellLabels = True
        Me.C1FgProjects.Size = New System.Drawing.Size(873, 230)
        Me.C1FgProjects.StyleInfo = resources.GetString("C1FgProjects.StyleInfo")
        Me.C1FgProjects.TabIndex = 2
        '
        'dlgProjects
        '
        Me.AcceptButton = Me.C1BtnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.C1BtnCancel
        Me.ClientSize = New System.Drawing.Size(879, 316)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "dlgProjects"
        Me.Text = "Qualevia BIM - Projekte"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.C1BtnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1BtnOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1FgProjects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents C1BtnCancel As C1.Win.C1Input.C1Button
    Friend WithEvents C1BtnOK As C1.Win.C1Input.C1Button
    Friend WithEvents C1TextBox1 As C1.Win.C1Input.C1TextBox
    Friend WithEvents C1FgProjects As C1.Win.C1FlexGrid.C1FlexGrid
End Class
