' Declares the state of the frmDiseñoFolio form: two OleDb connections, helper objects, label and
' paper measurements, printer choices, status flags and the WithEvents controls placed on the
' form.
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDiseñoFolio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Class-level Dim makes these fields Private, so code in any partial declaration of
    ''' frmDiseñoFolio can reach them but code outside the class cannot; they are Nothing until
    ''' assigned.
    ''' </summary>
    Dim cnn As OleDbConnection
    Dim cnAdmin As OleDbConnection

    Dim ObjetoRedimensionar As Redimensionar
    Dim objColor As Colorear

    ''' <summary>
    ''' prodLarg and prodAlto are Strings, while valorAncho and valorAlto are Doubles, so a size can
    ''' be held here both as text and as a number; the Double fields start at 0.
    ''' </summary>
    Dim prodLarg As String
    Dim prodAlto As String
    Dim valorAncho As Double
    Dim valorAlto As Double
    Dim apl_codigo_etiqueta As String
    Dim apl_nombre_etiqueta As String
    Dim apl_impresora As String
    Dim objIdiomas As Idiomas
    Dim ImpresoraPredeterminada As Integer
    Dim nombre_impresora As String
    ''' <summary>
    ''' Boolean fields such as this one start as False until code sets them.
    ''' </summary>
    Dim Es_la_ultima_impresora As Boolean
    'Required by the Windows Form Designer

    Friend WithEvents Group_impresora As GroupBox
    ''' <summary>
    ''' WithEvents lets methods handle these controls' events through Handles clauses; assigning a
    ''' new object to such a field moves those handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lb_nombreetiqueta As Label
    Friend WithEvents Group_tamano As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txt_anchopapel As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents txt_altopapel As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txt_etiqxfila As TextBox
    Friend WithEvents fr_cabecera As Panel
    Friend WithEvents Panel_datos As Panel
    Friend WithEvents Group_margenes As GroupBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label15 As Label
    Friend WithEvents bt_on_color As btnOnOff
    Friend WithEvents bt_on_talla As btnOnOff
    Friend WithEvents bt_on_pvp As btnOnOff
    Friend WithEvents bt_on_codigobarras As btnOnOff
    Friend WithEvents bt_on_nombre As btnOnOff
    Friend WithEvents GroupNumEtiquetas As GroupBox
    Friend WithEvents cmd40 As Button
    Friend WithEvents cmd60 As Button
    Friend WithEvents cmd80 As Button
    Friend WithEvents panel_impresoras As PanelTactil
    Friend WithEvents LocucionVoz1 As LocucionVoz.LocucionVoz
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cmd33 As Button
    Friend WithEvents cmd44 As Button
    Friend WithEvents cmd27 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label23 As Label

    ''' <summary>
    ''' These three flags, like staINI and Reglamentada below, start as False.
    ''' </summary>
    Dim ComprobarPnPreseleccionada As Boolean
    Dim ComprobarPnMuestraProducto As Boolean
    Dim ComprobarListaPrecios As Boolean

    Private objConexionBD As ConexionBD
    Dim dsr As System.Data.DataSet
    Dim staINI As Boolean

    Dim txiva As String

    Dim IdDiseno As Long
    Dim id_etiqueta As String

    Dim retorno As Boolean
    Dim rechazarCambiosPanel As Boolean
    Dim CodigoAplicacion As Long
    Dim codInternoApl As String
    Dim estado_form As String
    Dim codigo_diseno_ifolio As String

    Friend WithEvents objPanel_Empleado As ObjetoPanel

    ''' <summary>
    ''' These Integer fields hold only whole numbers, unlike the Double valorAncho and valorAlto,
    ''' and start at 0.
    ''' </summary>
    Dim valor_anchoetiqueta As Integer
    Dim valor_altoetiqueta As Integer
    Dim valor_etxcol As Integer

    Dim nombre_papel As String
    Dim id_impresora_str As String
    Dim valor_etxfila As Integer
    ''' <summary>
    ''' id_papel and IdDiseno are Long, whereas id_etiqueta and id_impresora_str hold identifiers as
    ''' Strings that stay Nothing until assigned.
    ''' </summary>
    Dim id_papel As Long

    Friend WithEvents objpanel_Imp As ObjetoPanel

    Dim codigo_respuesta As String
    Dim codigo_cabecera_respuesta As String
    Private codigo_laetiqueta As String

    ' Printer settings of the migration (CargarDatosMigracion).
    Dim DatosMigra As String
    Dim Reglamentada As Boolean
    Dim Formulariobusquedapadre As Form
    ' The printer column of the design's row, handed to each printer tile.
    Dim ImpresoraEtiqueta As String
    Dim IDProgramadorImpresoraLibre As String
    Dim SelControl As String
    ''' <summary>
    ''' Typed as Object, so member calls on it are resolved at run time when Option Strict is Off
    ''' and need a cast when it is On.
    ''' </summary>
    Dim objDiseño As Object
End Class
