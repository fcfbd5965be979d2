Option Strict On
Option Explicit On 

Partial Public Class FrmVAL_OPR_Sort
    Inherits System.Windows.Forms.Form

    'Форма переопределяет метод dispose для очистки списка компонентов.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows
    'Для ее модификации используйте конструктор форм Windows.  
    'Не изменяйте ее в редакторе исходного кода.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents AscOrDesc12 As System.Windows.Forms.RadioButton
    Friend WithEvents AscOrDesc11 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbFieldFoSort1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents AscOrDesc22 As System.Windows.Forms.RadioButton
    Friend WithEvents AscOrDesc21 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbFieldFoSort2 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents AscOrDesc32 As System.Windows.Forms.RadioButton
    Friend WithEvents AscOrDesc31 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbFieldFoSort3 As System.Windows.Forms.ComboBox
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.AscOrDesc12 = New System.Windows.Forms.RadioButton
        Me.AscOrDesc11 = New System.Windows.Forms.RadioButton
        Me.cmbFieldFoSort1 = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.AscOrDesc22 = New System.Windows.Forms.RadioButton
        Me.AscOrDesc21 = New System.Windows.Forms.RadioButton
        Me.cmbFieldFoSort2 = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.AscOrDesc32 = New System.Windows.Forms.RadioButton
        Me.AscOrDesc31 = New System.Windows.Forms.RadioButton
        Me.cmbFieldFoSort3 = New System.Windows.Forms.ComboBox
        Me.btnPrint = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.AscOrDesc12)
        Me.GroupBox1.Controls.Add(Me.AscOrDesc11)
        Me.GroupBox1.Controls.Add(Me.cmbFieldFoSort1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(345, 61)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Сортировать по"
        '
        'AscOrDesc12
        '
        Me.AscOrDesc12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscOrDesc12.Location = New System.Drawing.Point(224, 32)
        Me.AscOrDesc12.Name = "AscOrDesc12"
        Me.AscOrDesc12.Size = New System.Drawing.Size(100, 20)
        Me.AscOrDesc12.TabIndex = 3
        Me.AscOrDesc12.Text = "по убыванию"
        '
        'AscOrDesc11
        '
        Me.AscOrDesc11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscOrDesc11.Checked = True
        Me.AscOrDesc11.Location = New System.Drawing.Point(224, 16)
        Me.AscOrDesc11.Name = "AscOrDesc11"
        Me.AscOrDesc11.Size = New System.Drawing.Size(112, 21)
        Me.AscOrDesc11.TabIndex = 2
        Me.AscOrDesc11.TabStop = True
        Me.AscOrDesc11.Text = "по возрастанию"
        '
        'cmbFieldFoSort1
        '
        Me.cmbFieldFoSort1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFieldFoSort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldFoSort1.Items.AddRange(New Object() {"(не сортировать)", "номер счета резидента или нерезидента", "дата валютной операции", "код вида валютной операции", "код валюты платежа", "сумма валютной операции в валюте платежа", "код страны банка-получателя (отправителя платежа)", "номер Паспорта сделки", "код валюты цены", "сумма валютной операции в валюте цены"})
        Me.cmbFieldFoSort1.Location = New System.Drawing.Point(8, 16)
        Me.cmbFieldFoSort1.Name = "cmbFieldFoSort1"
        Me.cmbFieldFoSort1.Size = New System.Drawing.Size(209, 21)
        Me.cmbFieldFoSort1.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.AscOrDesc22)
        Me.GroupBox2.Controls.Add(Me.AscOrDesc21)
        Me.GroupBox2.Controls.Add(Me.cmbFieldFoSort2)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 72)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(345, 62)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Затем по"
        '
        'AscOrDesc22
        '
        Me.AscOrDesc22.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscOrDesc22.Location = New System.Drawing.Point(224, 32)
        Me.AscOrDesc22.Name = "AscOrDesc22"
        Me.AscOrDesc22.Size = New System.Drawing.Size(100, 20)
        Me.AscOrDesc22.TabIndex = 5
        Me.AscOrDesc22.Text = "по убыванию"
        '
        'AscOrDesc21
        '
        Me.AscOrDesc21.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscOrDesc21.Checked = True
        Me.AscOrDesc21.Location = New System.Drawing.Point(224, 16)
        Me.AscOrDesc21.Name = "AscOrDesc21"
        Me.AscOrDesc21.Size = New System.Drawing.Size(107, 21)
        Me.AscOrDesc21.TabIndex = 4
        Me.AscOrDesc21.TabStop = True
        Me.AscOrDesc21.Text = "по возрастанию"
        '
        'cmbFieldFoSort2
        '
        Me.cmbFieldFoSort2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFieldFoSort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldFoSort2.Items.AddRange(New Object() {"(не сортировать)", "номер счета резидента или нерезидента", "дата валютной операции", "код вида валютной операции", "код валюты платежа", "сумма валютной операции в валюте платежа", "код страны банка-получателя (отправителя платежа)", "номер Паспорта сделки", "код валюты цены", "сумма валютной операции в валюте цены"})
        Me.cmbFieldFoSort2.Location = New System.Drawing.Point(8, 16)
        Me.cmbFieldFoSort2.Name = "cmbFieldFoSort2"
        Me.cmbFieldFoSort2.Size = New System.Drawing.Size(209, 21)
        Me.cmbFieldFoSort2.TabIndex = 3
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.AscOrDesc32)
        Me.GroupBox3.Controls.Add(Me.AscOrDesc31)
        Me.GroupBox3.Controls.Add(Me.cmbFieldFoSort3)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(345, 61)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "В последнюю очередь, по"
        '
        'AscOrDesc32
        '
        Me.AscOrDesc32.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscOrDesc32.Location = New System.Drawing.Point(224, 32)
        Me.AscOrDesc32.Name = "AscOrDesc32"
        Me.AscOrDesc32.Size = New System.Drawing.Size(100, 20)
        Me.AscOrDesc32.TabIndex = 8
        Me.AscOrDesc32.Text = "по убыванию"
        '
        'AscOrDesc31
        '
        Me.AscOrDesc31.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AscOrDesc31.Checked = True
        Me.AscOrDesc31.Location = New System.Drawing.Point(224, 16)
        Me.AscOrDesc31.Name = "AscOrDesc31"
        Me.AscOrDesc31.Size = New System.Drawing.Size(107, 16)
        Me.AscOrDesc31.TabIndex = 7
        Me.AscOrDesc31.TabStop = True
        Me.AscOrDesc31.Text = "по возрастанию"
        '
        'cmbFieldFoSort3
        '
        Me.cmbFieldFoSort3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFieldFoSort3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldFoSort3.Items.AddRange(New Object() {"(не сортировать)", "номер счета резидента или нерезидента", "дата валютной операции", "код вида валютной операции", "код валюты платежа", "сумма валютной операции в валюте платежа", "код страны банка-получателя (отправителя платежа)", "номер Паспорта сделки", "код валюты цены", "сумма валютной операции в валюте цены"})
        Me.cmbFieldFoSort3.Location = New System.Drawing.Point(8, 16)
        Me.cmbFieldFoSort3.Name = "cmbFieldFoSort3"
        Me.cmbFieldFoSort3.Size = New System.Drawing.Size(209, 21)
        Me.cmbFieldFoSort3.TabIndex = 6
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPrint.Location = New System.Drawing.Point(8, 208)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(106, 24)
        Me.btnPrint.TabIndex = 9
        Me.btnPrint.Text = "Применить"
        '
        'FrmVAL_OPR_Sort
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(362, 240)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmVAL_OPR_Sort"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Критерии сортировки"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
