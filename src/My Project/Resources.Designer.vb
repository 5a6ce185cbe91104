''' <summary>
''' The program's own strings (My Project\Resources.resx): the folio sheet design's SQL texts and
''' the columns of Tbl_Posiciones_Impresion_Etiqueta that it reads.
''' </summary>
Namespace My.Resources

    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("CodigoBarras.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Msg_LoadinTblEtiqXNumEtiq() As String
            Get
                Return ResourceManager.GetString("Msg_LoadinTblEtiqXNumEtiq", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_Tabla_tblEtiquetas() As String
            Get
                Return ResourceManager.GetString("Msg_Tabla_tblEtiquetas", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_loadDatos() As String
            Get
                Return ResourceManager.GetString("Msg_loadDatos", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_UltimoCod_etiqXNumEtiq() As String
            Get
                Return ResourceManager.GetString("Msg_UltimoCod_etiqXNumEtiq", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_LoadultimoCod_etiq() As String
            Get
                Return ResourceManager.GetString("Msg_LoadultimoCod_etiq", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqcodigo() As String
            Get
                Return ResourceManager.GetString("Msg_etiqcodigo", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqimpresora() As String
            Get
                Return ResourceManager.GetString("Msg_etiqimpresora", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqnombre() As String
            Get
                Return ResourceManager.GetString("Msg_etiqnombre", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqnomon() As String
            Get
                Return ResourceManager.GetString("Msg_etiqnomon", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqnombreneg() As String
            Get
                Return ResourceManager.GetString("Msg_etiqnombreneg", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqtallaon() As String
            Get
                Return ResourceManager.GetString("Msg_etiqtallaon", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqtallaneg() As String
            Get
                Return ResourceManager.GetString("Msg_etiqtallaneg", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqcoloron() As String
            Get
                Return ResourceManager.GetString("Msg_etiqcoloron", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqcolorneg() As String
            Get
                Return ResourceManager.GetString("Msg_etiqcolorneg", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqpvpon() As String
            Get
                Return ResourceManager.GetString("Msg_etiqpvpon", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqpvpneg() As String
            Get
                Return ResourceManager.GetString("Msg_etiqpvpneg", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqcodigoon() As String
            Get
                Return ResourceManager.GetString("Msg_etiqcodigoon", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqcodigoneg() As String
            Get
                Return ResourceManager.GetString("Msg_etiqcodigoneg", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqMargIzq() As String
            Get
                Return ResourceManager.GetString("Msg_etiqMargIzq", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqMargSup() As String
            Get
                Return ResourceManager.GetString("Msg_etiqMargSup", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqMargDer() As String
            Get
                Return ResourceManager.GetString("Msg_etiqMargDer", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqMargInf() As String
            Get
                Return ResourceManager.GetString("Msg_etiqMargInf", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqEspHorizontal() As String
            Get
                Return ResourceManager.GetString("Msg_etiqEspHorizontal", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_nBlancos() As String
            Get
                Return ResourceManager.GetString("Msg_nBlancos", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqespvert() As String
            Get
                Return ResourceManager.GetString("Msg_etiqespvert", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiquetasxfila() As String
            Get
                Return ResourceManager.GetString("Msg_etiquetasxfila", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqAltoAEnca() As String
            Get
                Return ResourceManager.GetString("Msg_etiqAltoAEnca", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_etiqAnchoAEnc() As String
            Get
                Return ResourceManager.GetString("Msg_etiqAnchoAEnc", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_papelAlto() As String
            Get
                Return ResourceManager.GetString("Msg_papelAlto", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_PapelAncho() As String
            Get
                Return ResourceManager.GetString("Msg_PapelAncho", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_Printer() As String
            Get
                Return ResourceManager.GetString("Msg_Printer", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_A() As String
            Get
                Return ResourceManager.GetString("Msg_A", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_B() As String
            Get
                Return ResourceManager.GetString("Msg_B", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_C() As String
            Get
                Return ResourceManager.GetString("Msg_C", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_D() As String
            Get
                Return ResourceManager.GetString("Msg_D", Culture)
            End Get
        End Property

        Friend ReadOnly Property Msg_E() As String
            Get
                Return ResourceManager.GetString("Msg_E", Culture)
            End Get
        End Property

    End Module

End Namespace
