<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImprimirProductos
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImprimirProductos))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lb_nombreproducto = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbEtiquetas = New System.Windows.Forms.ComboBox()
        Me.txt_cantidadetiquetas = New System.Windows.Forms.TextBox()
        Me.lb_cantidad = New System.Windows.Forms.Label()
        Me.bt_salir_imprimir = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tmrEspera = New System.Windows.Forms.Timer(Me.components)
        Me.tmrCerrar = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAbrir = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lb_nombreproducto)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.cmbEtiquetas)
        Me.Panel1.Controls.Add(Me.txt_cantidadetiquetas)
        Me.Panel1.Controls.Add(Me.lb_cantidad)
        Me.Panel1.Controls.Add(Me.bt_salir_imprimir)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Location = New System.Drawing.Point(1, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(348, 328)
        Me.Panel1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(66, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(215, 16)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Escribe la cantidad de etiquetas:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_nombreproducto
        '
        Me.lb_nombreproducto.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_nombreproducto.Location = New System.Drawing.Point(6, 28)
        Me.lb_nombreproducto.Name = "lb_nombreproducto"
        Me.lb_nombreproducto.Size = New System.Drawing.Size(339, 23)
        Me.lb_nombreproducto.TabIndex = 38
        Me.lb_nombreproducto.Text = "Imprimir etiquetas de producto"
        Me.lb_nombreproducto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(3, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(174, 16)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Seleccione una etiqueta:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbEtiquetas
        '
        Me.cmbEtiquetas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbEtiquetas.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.cmbEtiquetas.FormattingEnabled = True
        Me.cmbEtiquetas.Items.AddRange(New Object() {"Etiqueta 1", "Etiqueta 2"})
        Me.cmbEtiquetas.Location = New System.Drawing.Point(182, 107)
        Me.cmbEtiquetas.Name = "cmbEtiquetas"
        Me.cmbEtiquetas.Size = New System.Drawing.Size(149, 22)
        Me.cmbEtiquetas.TabIndex = 36
        '
        'txt_cantidadetiquetas
        '
        Me.txt_cantidadetiquetas.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_cantidadetiquetas.Font = New System.Drawing.Font("Arial", 44.0!)
        Me.txt_cantidadetiquetas.Location = New System.Drawing.Point(182, 158)
        Me.txt_cantidadetiquetas.Name = "txt_cantidadetiquetas"
        Me.txt_cantidadetiquetas.Size = New System.Drawing.Size(149, 79)
        Me.txt_cantidadetiquetas.TabIndex = 35
        Me.txt_cantidadetiquetas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lb_cantidad
        '
        Me.lb_cantidad.AutoSize = True
        Me.lb_cantidad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_cantidad.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lb_cantidad.Location = New System.Drawing.Point(3, 184)
        Me.lb_cantidad.Name = "lb_cantidad"
        Me.lb_cantidad.Size = New System.Drawing.Size(159, 16)
        Me.lb_cantidad.TabIndex = 34
        Me.lb_cantidad.Text = "Cantidad de producto:"
        Me.lb_cantidad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bt_salir_imprimir
        '
        Me.bt_salir_imprimir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bt_salir_imprimir.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_salir_imprimir.Image = CType(resources.GetObject("bt_salir_imprimir.Image"), System.Drawing.Image)
        Me.bt_salir_imprimir.Location = New System.Drawing.Point(182, 256)
        Me.bt_salir_imprimir.Name = "bt_salir_imprimir"
        Me.bt_salir_imprimir.Size = New System.Drawing.Size(163, 62)
        Me.bt_salir_imprimir.TabIndex = 33
        Me.bt_salir_imprimir.Text = "Cancelar"
        Me.bt_salir_imprimir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_salir_imprimir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bt_salir_imprimir.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(3, 256)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(163, 62)
        Me.Button1.TabIndex = 32
        Me.Button1.Text = "Imprimir etiquetas"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'tmrEspera
        '
        Me.tmrEspera.Interval = 20000
        '
        'tmrCerrar
        '
        Me.tmrCerrar.Interval = 10
        '
        'tmrAbrir
        '
        Me.tmrAbrir.Enabled = True
        Me.tmrAbrir.Interval = 10
        '
        'frmImprimirProductos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 330)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmImprimirProductos"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmImprimirProductos"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lb_nombreproducto As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbEtiquetas As ComboBox
    Friend WithEvents txt_cantidadetiquetas As TextBox
    Friend WithEvents lb_cantidad As Label
    Friend WithEvents bt_salir_imprimir As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents tmrEspera As Timer
    Friend WithEvents tmrCerrar As Timer
    Friend WithEvents tmrAbrir As Timer
    Friend WithEvents objpanel_Imp As ObjetoPanel
End Class
