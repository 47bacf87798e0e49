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
    'コードエディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lblFrame = New System.Windows.Forms.Label()
        Me.btnTorbenor = New System.Windows.Forms.Button()
        Me.lblAccess = New System.Windows.Forms.Label()
        Me.lblCodeM = New System.Windows.Forms.Label()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.btnFrame = New System.Windows.Forms.Button()
        Me.btnAccess = New System.Windows.Forms.Button()
        Me.btnCodeM = New System.Windows.Forms.Button()
        Me.BtnSCutEVS = New System.Windows.Forms.Button()
        Me.BtnSCutEVD = New System.Windows.Forms.Button()
        Me.LblSCut = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblFrame
        '
        Me.lblFrame.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFrame.Location = New System.Drawing.Point(15, 11)
        Me.lblFrame.Name = "lblFrame"
        Me.lblFrame.Size = New System.Drawing.Size(398, 24)
        Me.lblFrame.TabIndex = 0
        Me.lblFrame.Text = ".Net Framework = OK"
        Me.lblFrame.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnTorbenor
        '
        Me.btnTorbenor.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTorbenor.Location = New System.Drawing.Point(21, 299)
        Me.btnTorbenor.Name = "btnTorbenor"
        Me.btnTorbenor.Size = New System.Drawing.Size(374, 34)
        Me.btnTorbenor.TabIndex = 1
        Me.btnTorbenor.Text = "楽送　インストール"
        Me.btnTorbenor.UseVisualStyleBackColor = True
        '
        'lblAccess
        '
        Me.lblAccess.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAccess.Location = New System.Drawing.Point(12, 98)
        Me.lblAccess.Name = "lblAccess"
        Me.lblAccess.Size = New System.Drawing.Size(398, 24)
        Me.lblAccess.TabIndex = 2
        Me.lblAccess.Text = ".Net Framework = OK"
        Me.lblAccess.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCodeM
        '
        Me.lblCodeM.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCodeM.Location = New System.Drawing.Point(15, 183)
        Me.lblCodeM.Name = "lblCodeM"
        Me.lblCodeM.Size = New System.Drawing.Size(401, 24)
        Me.lblCodeM.TabIndex = 3
        Me.lblCodeM.Text = ".Net Framework = OK"
        Me.lblCodeM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFile
        '
        Me.lblFile.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFile.Location = New System.Drawing.Point(18, 272)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(386, 24)
        Me.lblFile.TabIndex = 4
        Me.lblFile.Text = ".Net Framework = OK"
        Me.lblFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnFrame
        '
        Me.btnFrame.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFrame.Location = New System.Drawing.Point(21, 38)
        Me.btnFrame.Name = "btnFrame"
        Me.btnFrame.Size = New System.Drawing.Size(374, 34)
        Me.btnFrame.TabIndex = 5
        Me.btnFrame.Text = ".Net Framework　インストール"
        Me.btnFrame.UseVisualStyleBackColor = True
        '
        'btnAccess
        '
        Me.btnAccess.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAccess.Location = New System.Drawing.Point(21, 125)
        Me.btnAccess.Name = "btnAccess"
        Me.btnAccess.Size = New System.Drawing.Size(374, 34)
        Me.btnAccess.TabIndex = 6
        Me.btnAccess.Text = "AccessDatabaseEngine　インストール"
        Me.btnAccess.UseVisualStyleBackColor = True
        '
        'btnCodeM
        '
        Me.btnCodeM.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCodeM.Location = New System.Drawing.Point(21, 210)
        Me.btnCodeM.Name = "btnCodeM"
        Me.btnCodeM.Size = New System.Drawing.Size(374, 34)
        Me.btnCodeM.TabIndex = 7
        Me.btnCodeM.Text = "CodeMeter　インストール"
        Me.btnCodeM.UseVisualStyleBackColor = True
        '
        'BtnSCutEVS
        '
        Me.BtnSCutEVS.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSCutEVS.Location = New System.Drawing.Point(21, 388)
        Me.BtnSCutEVS.Name = "BtnSCutEVS"
        Me.BtnSCutEVS.Size = New System.Drawing.Size(180, 34)
        Me.BtnSCutEVS.TabIndex = 8
        Me.BtnSCutEVS.Text = "標準版"
        Me.BtnSCutEVS.UseVisualStyleBackColor = True
        '
        'BtnSCutEVD
        '
        Me.BtnSCutEVD.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSCutEVD.Location = New System.Drawing.Point(215, 388)
        Me.BtnSCutEVD.Name = "BtnSCutEVD"
        Me.BtnSCutEVD.Size = New System.Drawing.Size(180, 34)
        Me.BtnSCutEVD.TabIndex = 9
        Me.BtnSCutEVD.Text = "ＤＭエディション"
        Me.BtnSCutEVD.UseVisualStyleBackColor = True
        '
        'LblSCut
        '
        Me.LblSCut.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSCut.Location = New System.Drawing.Point(30, 361)
        Me.LblSCut.Name = "LblSCut"
        Me.LblSCut.Size = New System.Drawing.Size(386, 24)
        Me.LblSCut.TabIndex = 10
        Me.LblSCut.Text = "評価用ショートカット作成"
        Me.LblSCut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 433)
        Me.Controls.Add(Me.LblSCut)
        Me.Controls.Add(Me.BtnSCutEVD)
        Me.Controls.Add(Me.BtnSCutEVS)
        Me.Controls.Add(Me.btnCodeM)
        Me.Controls.Add(Me.btnAccess)
        Me.Controls.Add(Me.btnFrame)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.lblCodeM)
        Me.Controls.Add(Me.lblAccess)
        Me.Controls.Add(Me.btnTorbenor)
        Me.Controls.Add(Me.lblFrame)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "楽送セットアップツール"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFrame As System.Windows.Forms.Label
    Friend WithEvents btnTorbenor As System.Windows.Forms.Button
    Friend WithEvents lblAccess As System.Windows.Forms.Label
    Friend WithEvents lblCodeM As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents btnFrame As System.Windows.Forms.Button
    Friend WithEvents btnAccess As System.Windows.Forms.Button
    Friend WithEvents btnCodeM As System.Windows.Forms.Button
    Friend WithEvents BtnSCutEVS As System.Windows.Forms.Button
    Friend WithEvents BtnSCutEVD As System.Windows.Forms.Button
    Friend WithEvents LblSCut As System.Windows.Forms.Label

End Class
