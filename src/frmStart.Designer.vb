<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStart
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbQBetr = New System.Windows.Forms.TextBox
        Me.tbQKern = New System.Windows.Forms.TextBox
        Me.cmdSuche2 = New System.Windows.Forms.Button
        Me.cmdSuche1 = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.Label27 = New System.Windows.Forms.Label
        Me.cmdImportStarten = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdBitteWarten = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.cmdBitteWarten)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.tbQBetr)
        Me.Panel1.Controls.Add(Me.tbQKern)
        Me.Panel1.Controls.Add(Me.cmdSuche2)
        Me.Panel1.Controls.Add(Me.cmdSuche1)
        Me.Panel1.Location = New System.Drawing.Point(12, 69)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(868, 132)
        Me.Panel1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(206, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(480, 13)
        Me.Label3.TabIndex = 378
        Me.Label3.Text = "Bitte per Klick auf die Buttons ""bestimmen"" die beiden Datenbank-Dateien von pro" & _
            "BADO auswählen"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(46, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 371
        Me.Label1.Text = "kernDat.txt"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(7, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 372
        Me.Label2.Text = "betreuungenDat.txt"
        '
        'tbQBetr
        '
        Me.tbQBetr.Location = New System.Drawing.Point(111, 88)
        Me.tbQBetr.Name = "tbQBetr"
        Me.tbQBetr.Size = New System.Drawing.Size(660, 20)
        Me.tbQBetr.TabIndex = 376
        Me.tbQBetr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbQKern
        '
        Me.tbQKern.Location = New System.Drawing.Point(111, 46)
        Me.tbQKern.Name = "tbQKern"
        Me.tbQKern.Size = New System.Drawing.Size(660, 20)
        Me.tbQKern.TabIndex = 373
        Me.tbQKern.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdSuche2
        '
        Me.cmdSuche2.ForeColor = System.Drawing.Color.White
        Me.cmdSuche2.Location = New System.Drawing.Point(777, 85)
        Me.cmdSuche2.Name = "cmdSuche2"
        Me.cmdSuche2.Size = New System.Drawing.Size(78, 25)
        Me.cmdSuche2.TabIndex = 375
        Me.cmdSuche2.Text = "bestimmen"
        Me.cmdSuche2.UseVisualStyleBackColor = True
        '
        'cmdSuche1
        '
        Me.cmdSuche1.ForeColor = System.Drawing.Color.White
        Me.cmdSuche1.Location = New System.Drawing.Point(777, 43)
        Me.cmdSuche1.Name = "cmdSuche1"
        Me.cmdSuche1.Size = New System.Drawing.Size(78, 25)
        Me.cmdSuche1.TabIndex = 374
        Me.cmdSuche1.Text = "bestimmen"
        Me.cmdSuche1.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(15, Byte), Integer), CType(CType(25, Byte), Integer))
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.Color.White
        Me.cmdExit.Location = New System.Drawing.Point(790, 224)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(78, 35)
        Me.cmdExit.TabIndex = 49
        Me.cmdExit.Text = "Beenden"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(256, 27)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(400, 24)
        Me.Label27.TabIndex = 370
        Me.Label27.Text = "Datenübernahme von proBADO zu proBADO2"
        '
        'cmdImportStarten
        '
        Me.cmdImportStarten.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdImportStarten.ForeColor = System.Drawing.Color.White
        Me.cmdImportStarten.Location = New System.Drawing.Point(706, 224)
        Me.cmdImportStarten.Name = "cmdImportStarten"
        Me.cmdImportStarten.Size = New System.Drawing.Size(78, 35)
        Me.cmdImportStarten.TabIndex = 377
        Me.cmdImportStarten.Text = "Übernahme starten"
        Me.cmdImportStarten.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(121, 204)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(399, 13)
        Me.Label4.TabIndex = 379
        Me.Label4.Text = "Die beiden proBADO2-DB-Dateien werden im Verzeichnis dieses Programms erstellt"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(121, 226)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(459, 33)
        Me.Label5.TabIndex = 380
        Me.Label5.Text = "Sollten sich im Programmverzeichnis die Dateien 'kernDat.txt' oder 'betrDat.txt' " & _
            "befinden, werden diese ohne Nachfrage überschrieben!"
        '
        'cmdBitteWarten
        '
        Me.cmdBitteWarten.BackColor = System.Drawing.Color.Maroon
        Me.cmdBitteWarten.Enabled = False
        Me.cmdBitteWarten.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBitteWarten.ForeColor = System.Drawing.Color.White
        Me.cmdBitteWarten.Location = New System.Drawing.Point(0, -9)
        Me.cmdBitteWarten.Name = "cmdBitteWarten"
        Me.cmdBitteWarten.Size = New System.Drawing.Size(863, 136)
        Me.cmdBitteWarten.TabIndex = 381
        Me.cmdBitteWarten.Text = "bei der Arbeit, bitte warten..."
        Me.cmdBitteWarten.UseVisualStyleBackColor = False
        '
        'frmStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(888, 277)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdImportStarten)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.Name = "frmStart"
        Me.Text = "frmStart"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbQKern As System.Windows.Forms.TextBox
    Friend WithEvents cmdSuche2 As System.Windows.Forms.Button
    Friend WithEvents cmdSuche1 As System.Windows.Forms.Button
    Friend WithEvents tbQBetr As System.Windows.Forms.TextBox
    Friend WithEvents cmdImportStarten As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdBitteWarten As System.Windows.Forms.Button
End Class
