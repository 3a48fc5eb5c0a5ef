<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.LogOutputTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_start = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label_ueberpruefungen = New System.Windows.Forms.Label()
        Me.label_diensteneustart = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CheckBox_log = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LogOutputTextBox
        '
        Me.LogOutputTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LogOutputTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LogOutputTextBox.Location = New System.Drawing.Point(0, 36)
        Me.LogOutputTextBox.Multiline = True
        Me.LogOutputTextBox.Name = "LogOutputTextBox"
        Me.LogOutputTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.LogOutputTextBox.Size = New System.Drawing.Size(1284, 404)
        Me.LogOutputTextBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Gestartet:"
        '
        'Label_start
        '
        Me.Label_start.AutoSize = True
        Me.Label_start.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_start.Location = New System.Drawing.Point(71, 9)
        Me.Label_start.Name = "Label_start"
        Me.Label_start.Size = New System.Drawing.Size(15, 16)
        Me.Label_start.TabIndex = 2
        Me.Label_start.Text = "0"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(289, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Anzahl Überprüfungen:"
        '
        'Label_ueberpruefungen
        '
        Me.Label_ueberpruefungen.AutoSize = True
        Me.Label_ueberpruefungen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_ueberpruefungen.Location = New System.Drawing.Point(437, 9)
        Me.Label_ueberpruefungen.Name = "Label_ueberpruefungen"
        Me.Label_ueberpruefungen.Size = New System.Drawing.Size(15, 16)
        Me.Label_ueberpruefungen.TabIndex = 4
        Me.Label_ueberpruefungen.Text = "0"
        '
        'label_diensteneustart
        '
        Me.label_diensteneustart.AutoSize = True
        Me.label_diensteneustart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_diensteneustart.ForeColor = System.Drawing.Color.DarkRed
        Me.label_diensteneustart.Location = New System.Drawing.Point(643, 9)
        Me.label_diensteneustart.Name = "label_diensteneustart"
        Me.label_diensteneustart.Size = New System.Drawing.Size(15, 16)
        Me.label_diensteneustart.TabIndex = 6
        Me.label_diensteneustart.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(499, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(138, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Anzahl Dienstneustart:"
        '
        'CheckBox_log
        '
        Me.CheckBox_log.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_log.AutoSize = True
        Me.CheckBox_log.Location = New System.Drawing.Point(1158, 10)
        Me.CheckBox_log.Name = "CheckBox_log"
        Me.CheckBox_log.Size = New System.Drawing.Size(43, 17)
        Me.CheckBox_log.TabIndex = 9
        Me.CheckBox_log.Text = "Log"
        Me.CheckBox_log.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label3.Location = New System.Drawing.Point(1240, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "INFO"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1284, 440)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CheckBox_log)
        Me.Controls.Add(Me.label_diensteneustart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label_ueberpruefungen)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label_start)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LogOutputTextBox)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Logdatei Checker"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LogOutputTextBox As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label_start As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label_ueberpruefungen As Label
    Friend WithEvents label_diensteneustart As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents CheckBox_log As CheckBox
    Friend WithEvents Label3 As Label
End Class
