Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Wraps one open OleDbConnection and runs SQL text against it. Statements are either passed in
''' ready-made or built from "campo=valor;" strings using each column's .NET type. The decimal
''' separator and the workgroup flag are fixed at construction and steer how that text is built and
''' rewritten.
''' </summary>
Public Class ConexionBD
    ''' <summary>
    ''' Every query, fill and command in the class runs on this connection. None of them opens it,
    ''' so callers must pass or keep it in the open state.
    ''' </summary>
    Public Property _conexion As OleDbConnection
    ''' <summary>
    ''' Captured once from the constructing thread's culture. The Double branches of the value
    ''' builders use it, so a later culture change on another thread is not seen.
    ''' </summary>
    Private separadorDecimal As String
    ''' <summary>
    ''' Set only by the constructor. When true, ConsultaBD, ConsultaBD_DataTableReader,
    ''' ConsultaBD_DataTable and GrabacionBD rewrite statement text, the DataTableReader variant
    ''' shows OleDb errors, and Update_BD_Local uses UpdateRegistro instead of
    ''' UpdateRegistro_sintienda.
    ''' </summary>
    Private esGrupoTrabajo As Boolean = False

    Public Sub New(Conexion As OleDbConnection)
        _conexion = Conexion
        Me.separadorDecimal = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' The match is case-insensitive because the connection string is lowercased first. A
        ' string that names either workgroup file anywhere turns on the flag.
        If LCase(Conexion.ConnectionString).Contains("sscf.mdw") Or LCase(Conexion.ConnectionString).Contains("sgtbt.mdw") Then
            esGrupoTrabajo = True
        End If
    End Sub

    '
    '    Método que permite abrir la BD.  
    '*************************************

    Public Shared Function AbrirConexion() As ConexionBD
        ' Only the first Case sets this. That project then opens from the current directory
        ' instead of the \BBDD\ folder.
        Dim sinCarpetaBBDD As Boolean = False
        Dim tipoPrograma As String = ""
        Dim cadenaconexion, Resultado As String
        ' If the prompt is cancelled or left empty, the text is "". That falls to Case Else,
        ' leaves tipoPrograma empty and ends at the Return Nothing in the Else branch.
        Resultado = InputBox("Inserte el Proyecto que desea abrir: ", "Abra su BMC", "")
        ' Matching uses the trimmed text, but Case Else keeps the untrimmed input. For example, "
        ' " matches no Case and gives a non-empty tipoPrograma, so the open of "\BBDD\  .mdb" is
        ' attempted, fails and returns Nothing.
        Select Case Trim(Resultado)
            Case "camiseria_peldafen"
                tipoPrograma = "camiseria"
                sinCarpetaBBDD = True
            Case "velnoren_peldafen"
                tipoPrograma = "velnoren"
            Case "raldenor_peldafen"
                tipoPrograma = "raldenor"
            Case "camiseria"
                tipoPrograma = "camiseria"
            Case "scf"
                tipoPrograma = "scf"
            ' Here and for "tellavo", the file opened has a different name from the text typed.
            Case "lab_image_sscf"
                tipoPrograma = "cysania_sscf"
            Case "actualizador"
                tipoPrograma = "actualizador"
            Case "peleteria"
                tipoPrograma = "peleteria"
            Case "almamater"
                tipoPrograma = "almamater"
            Case "cyrivel"
                tipoPrograma = "cyrivel"
            Case "draletro"
                tipoPrograma = "draletro"
            Case "tellavo"
                tipoPrograma = "pridanix"
            Case "jalvara"
                tipoPrograma = "jalvara"
            Case "welrevia"
                tipoPrograma = "welrevia"
            Case "paradise"
                tipoPrograma = "paradise"
            Case Else
                tipoPrograma = Resultado
        End Select
        If tipoPrograma.Length > 0 Then
            ' A path starting with "\" is resolved against the root of the current drive. For
            ' example, "scf" gives data source=\BBDD\scf.mdb on whatever drive the process is
            ' running from.
            cadenaconexion = "provider=microsoft.jet.oledb.4.0;data source=\BBDD\" & tipoPrograma & ".mdb"
            If sinCarpetaBBDD Then
                ' Without a leading separator, the file is looked up relative to the process's
                ' current working directory.
                cadenaconexion = "provider=microsoft.jet.oledb.4.0;data source=" & tipoPrograma & ".mdb"
            End If
            Dim conn As New OleDbConnection(cadenaconexion)
            Try
                ' Any failure to open is turned into a Nothing result, so callers must test for
                ' Nothing before using the returned object.
                conn.Open()
                Return New ConexionBD(conn)
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Opens &lt;tipoPrograma&gt;.mdb in the directory of the running executable, with no prompt
    ''' and no workgroup mapping. For example, "scf" opens Application.StartupPath\scf.mdb. The
    ''' argument must not be Nothing, because .Length is read first.
    ''' </summary>
    Public Shared Function AbrirConexionXTipoPrograma(tipoPrograma As String) As ConexionBD
        Dim cadenaconexion As String
        ' An empty name returns Nothing without attempting a connection, like the prompt-based
        ' overload.
        If tipoPrograma.Length > 0 Then
            cadenaconexion = "provider=microsoft.jet.oledb.4.0;data source=" & Application.StartupPath & "\" & tipoPrograma & ".mdb"
            Dim conn As New OleDbConnection(cadenaconexion)
            Try
                conn.Open()
                Return New ConexionBD(conn)
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    '
    '    Método que permite hacer operaciones con BD.  
    '***************************************************
    Public Function ConsultaBD(consulta As String) As OleDbDataReader
        ' Stays Nothing only if execution throws, and in that case the exception propagates
        ' anyway.
        Dim Resultado As OleDbDataReader = Nothing
        ' For workgroup connections only, the text is rewritten the same way as in the other three
        ' executors. Each "$$" becomes a single quote and each "à" becomes "|||". "create",
        ' whitespace, "table" becomes "create `table", and "delete", whitespace, "from" becomes
        ' "delete  from" with two spaces, both in any letter case. For example, "CREATE   TABLE T"
        ' becomes "create `table T".
        If esGrupoTrabajo Then
            consulta = consulta.Replace("$$", "'")
            consulta = consulta.Replace("à", "|||")
            consulta = Regex.Replace(consulta, "create\s+table", "create `table", RegexOptions.IgnoreCase)
            consulta = Regex.Replace(consulta, "delete\s+from", "delete  from", RegexOptions.IgnoreCase)
        End If
        Dim cmd As New OleDbCommand
        Try
            cmd = New OleDbCommand(consulta, _conexion)
            ' The returned reader is live on _conexion. The caller owns it and must close it to
            ' release it.
            Resultado = cmd.ExecuteReader()
        Catch ex As OleDbException
            ' Both catches rethrow unchanged, so errors reach the caller, unlike GrabacionBD,
            ' which swallows them.
            Throw
        Catch ex As Exception
            Throw
        End Try
        ' The command is disposed before returning, and the reader created from it is still what
        ' the caller receives.
        If cmd IsNot Nothing Then cmd.Dispose()
        Return Resultado
    End Function

    ''' <summary>
    ''' Copies the whole result into a disconnected DataTable and hands back a reader over that
    ''' copy. The caller can therefore read it without holding the connection. On any error, it
    ''' returns Nothing instead of throwing.
    ''' </summary>
    Public Function ConsultaBD_DataTableReader(consulta As String) As DataTableReader
        Dim Result As DataTableReader = Nothing
        If esGrupoTrabajo Then
            consulta = consulta.Replace("$$", "'")
            consulta = consulta.Replace("à", "|||")
            consulta = Regex.Replace(consulta, "create\s+table", "create `table", RegexOptions.IgnoreCase)
            consulta = Regex.Replace(consulta, "delete\s+from", "delete  from", RegexOptions.IgnoreCase)
        End If
        Try
            Dim dataAdapter As New OleDbDataAdapter(consulta, _conexion)
            Dim dataTable As New DataTable
            ' Fill opens the connection itself if it is closed, and restores that state
            ' afterwards.
            dataAdapter.Fill(dataTable)
            Result = dataTable.CreateDataReader
        Catch ex As OleDbException
            ' Only workgroup connections get the message box. It shows the rewritten query, the
            ' exception text and the OleDb error code. Other connections get a silent Nothing.
            If esGrupoTrabajo Then
                MsgBox("Error en consulta : " & consulta & Chr(13) & ex.ToString & Chr(13) & ex.ErrorCode, MsgBoxStyle.Information, "Atencion")
            End If
        Catch ex As Exception

        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Same rewriting as the other executors, but the filled DataTable itself is returned and every
    ''' exception is rethrown to the caller.
    ''' </summary>
    Public Function ConsultaBD_DataTable(consulta As String) As DataTable
        Dim Result As DataTable = Nothing
        If esGrupoTrabajo Then
            consulta = consulta.Replace("$$", "'")
            consulta = consulta.Replace("à", "|||")
            consulta = Regex.Replace(consulta, "create\s+table", "create `table", RegexOptions.IgnoreCase)
            consulta = Regex.Replace(consulta, "delete\s+from", "delete  from", RegexOptions.IgnoreCase)
        End If
        Try
            Dim dataAdapter As New OleDbDataAdapter(consulta, _conexion)
            Result = New DataTable
            dataAdapter.Fill(Result)
        Catch ex As OleDbException
            Throw
        Catch ex As Exception
            Throw
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Runs a statement that returns no rows and gives back ExecuteNonQuery's affected-row count.
    ''' Every exception is swallowed and 0 is returned, so 0 means either no row was touched or the
    ''' statement failed. Insert_BD_Local, Update_BD_Local and Delete_BD_Local ignore this value.
    ''' </summary>
    Public Function GrabacionBD(consulta As String) As Integer
        Dim Resultado As Integer = 0
        If esGrupoTrabajo Then
            consulta = consulta.Replace("$$", "'")
            consulta = consulta.Replace("à", "|||")
            consulta = Regex.Replace(consulta, "create\s+table", "create `table", RegexOptions.IgnoreCase)
            consulta = Regex.Replace(consulta, "delete\s+from", "delete  from", RegexOptions.IgnoreCase)
        End If
        Dim cmd As New OleDbCommand
        Try
            cmd = New OleDbCommand(consulta, _conexion)
            Resultado = cmd.ExecuteNonQuery()
        Catch ex As OleDbException

        Catch ex As Exception

        End Try
        If cmd IsNot Nothing Then cmd.Dispose()
        Return Resultado
    End Function

    ''' <summary>
    ''' Builds and runs one INSERT from Campos_Valores in the form "campo=valor;campo=valor;".
    ''' Column types come from VolcadoRegistro, and the statement is optionally appended to a
    ''' migration file.
    ''' </summary>
    Public Sub Insert_BD_Local(Tabla As String, Campos_Valores As String, tienda As String, Migracion As Boolean,
                         Optional condicion As String = "")
        Dim valores() As String, v_array() As String, c_array() As String, posicion As Integer, nombres_General As String, valores_general As String
        Dim consulta As String = ""
        nombres_General = "("
        ' The loops below stop at UBound - 1, so the text after the last ";" is never read and the
        ' string must end with ";". For example, "Nombre=Ana;Edad=30;" splits into three items,
        ' and only items 0 and 1 are used.
        valores = Split(Campos_Valores, ";")
        ' A piece with no "=" is taken as the rest of the previous value, cut off by a ";" inside
        ' it. It is glued back without the ";" and then blanked. For example, "Nota=a;b;Edad=3;"
        ' becomes "Nota=ab", "", "Edad=3". The first piece must contain "=", or index -1 is
        ' accessed.
        For posicion = 0 To UBound(valores) - 1
            If InStr(valores(posicion), "=") = 0 Then
                valores(posicion - 1) = valores(posicion - 1) & valores(posicion)
                valores(posicion) = ""
            End If
        Next posicion
        ' Both arrays are sized to the full split length. Blanked slots stay Nothing, and
        ' VolcadoRegistro skips them.
        ReDim c_array(UBound(valores)), v_array(UBound(valores))
        For posicion = 0 To UBound(valores) - 1
            If valores(posicion) <> "" Then
                c_array(posicion) = Split(valores(posicion), "=")(0)
                ' Only the text between the first and second "=" is kept as the value. For
                ' example, "F=a=b" yields "a".
                v_array(posicion) = Replace(Split(valores(posicion), "=")(1), ";", " ")
                ' Every column except the one at the last used index gets a trailing ", ". The
                ' last one closes the list and adds Tienda when a shop code is given. For example,
                ' "Nombre=Ana;Edad=30;" with tienda "T1" gives "(Nombre, Edad, Tienda) ".
                If posicion < UBound(valores) - 1 Then
                    nombres_General = nombres_General & c_array(posicion) & ", "
                Else
                    If tienda.Length > 0 Then
                        nombres_General = nombres_General & c_array(posicion) & ", Tienda) "
                    Else
                        nombres_General = nombres_General & c_array(posicion) & ")"
                    End If
                End If
            End If
        Next posicion
        valores_general = VolcadoRegistro(Tabla, c_array, v_array)
        If valores_general.Length > 0 Then
            If tienda.Length > 0 Then
                ' Drops the closing parenthesis so the shop literal can be added inside the list.
                ' For example, "('Ana', 30)" becomes "('Ana', 30,'T1')", matching the Tienda
                ' column appended to the name list.
                valores_general = Mid(valores_general, 1, Len(valores_general) - 1)
                valores_general = valores_general & ",'" & tienda & "')"
            End If
            consulta = "INSERT INTO " & Tabla & " " & nombres_General & " VALUES " & valores_general
            ' The statement is written to the migration file even when execution failed, because
            ' GrabacionBD reports no error.
            GrabacionBD(consulta)
            If Migracion Then
                Moldeo_consulta(consulta, tienda)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one UPDATE from the same "campo=valor;" format as Insert_BD_Local. Before executing
    ''' it, it can log an INCIDENCIAS row, and afterwards it can append the statement to the
    ''' migration file.
    ''' </summary>
    Public Sub Update_BD_Local(Tabla As String, Campos_Valores As String, tienda As String, Migracion As Boolean,
                         Optional condicion As String = "", Optional GeneraIncidencia As Boolean = False,
                         Optional CodIncidencia As String = "", Optional DetalleModificacion As String = "",
                         Optional textolibreincidencia As String = "", Optional codEmpleado_autor As Long = -1)
        Dim valores() As String, v_array() As String, c_array() As String, posicion As Integer, nombres_General As String, valores_general As String
        Dim consulta As String = ""
        nombres_General = "("
        ' Splitting and continuation handling are identical to Insert_BD_Local: the string must
        ' end with ";", and a piece without "=" is merged into the previous value.
        valores = Split(Campos_Valores, ";")
        For posicion = 0 To UBound(valores) - 1
            If InStr(valores(posicion), "=") = 0 Then
                valores(posicion - 1) = valores(posicion - 1) & valores(posicion)
                valores(posicion) = ""
            End If
        Next posicion
        ReDim c_array(UBound(valores)), v_array(UBound(valores))
        For posicion = 0 To UBound(valores) - 1
            If valores(posicion) <> "" Then
                c_array(posicion) = Split(valores(posicion), "=")(0)
                v_array(posicion) = Replace(Split(valores(posicion), "=")(1), ";", " ")
                If posicion < UBound(valores) - 1 Then
                    nombres_General = nombres_General & c_array(posicion) & ", "
                Else
                    nombres_General = nombres_General & c_array(posicion) & ") "
                End If
            End If
        Next posicion
        ' The workgroup path keeps names and values as given and appends an unbracketed Tienda.
        ' The other path trims both and brackets [Tienda]. For example, "Nombre=Ana;Edad=30;" with
        ' tienda "T1" gives "Nombre='Ana', Edad=30, [Tienda] ='T1'" when Nombre is text and Edad
        ' is an integer column.
        If esGrupoTrabajo Then
            valores_general = UpdateRegistro(Tabla, c_array, v_array)
            If tienda.Length > 0 Then valores_general = valores_general & ", Tienda ='" & tienda & "'"
            ' With no condition, the UPDATE has no WHERE clause and changes every row of the
            ' table.
            If condicion = "" Then
                consulta = "UPDATE " & Tabla & " SET " & valores_general
            Else
                consulta = "UPDATE " & Tabla & " SET " & valores_general & " WHERE " & condicion
            End If
        Else
            valores_general = UpdateRegistro_sintienda(Tabla, c_array, v_array)
            If tienda.Length > 0 Then valores_general = valores_general & ", [Tienda] ='" & tienda & "'"

            If condicion = "" Then
                consulta = "UPDATE " & Tabla & " SET " & valores_general
            Else
                consulta = "UPDATE " & Tabla & " SET " & valores_general

                ' The condition is split on "[select " and rejoined with the same marker between
                ' the parts. For example, "a = [select b" splits into "a = " and "b" and rejoins
                ' to "a = [select b", the same characters that were passed in.
                If LCase(condicion).Contains("[select ") Then
                    Dim separadores(0) As String
                    separadores(0) = "[select "
                    'condicion =  "nombre_tabla = "+[select codigo_Barras from tabla_x where id ='3']"

                    Dim partesCondicion = condicion.Split(separadores, System.StringSplitOptions.None)
                    Dim dameCadena As String = ""

                    For x As Integer = 0 To partesCondicion.Count - 1
                        If x = 0 Then
                            dameCadena = dameCadena & partesCondicion(x).ToString()
                        Else
                            dameCadena = dameCadena & separadores(0) & partesCondicion(x).ToString()
                        End If

                    Next
                    consulta = consulta & " WHERE " & dameCadena
                Else
                    consulta = consulta & " WHERE " & condicion
                End If
            End If
        End If
        ' The incidence is written before the UPDATE runs, because
        ' GenerarTextoIncidenciaModifiacion reads the row's current values to compare them with
        ' the new ones. After the update, the old values would no longer be in the table.
        If GeneraIncidencia Then
            GenerarIncidencia(Tabla, condicion, valores_general, DetalleModificacion,
                                CodIncidencia, codEmpleado_autor, textolibreincidencia)
        End If
        GrabacionBD(consulta)
        If Migracion Then
            Moldeo_consulta(consulta, tienda)
        End If
    End Sub


    ''' <summary>
    ''' Without a condition, this deletes every row of the table. The statement also passes through
    ''' GrabacionBD's workgroup rewriting, so "DELETE FROM" becomes "delete  from" there.
    ''' </summary>
    Public Sub Delete_BD_Local(Tabla As String, tienda As String, Migracion As Boolean,
                         Optional condicion As String = "")
        Dim consulta As String = ""
        If condicion = "" Then
            consulta = "DELETE FROM " & Tabla
        Else
            consulta = "DELETE FROM " & Tabla & " WHERE " & condicion
        End If
        GrabacionBD(consulta)
        If Migracion Then
            Moldeo_consulta(consulta, tienda)
        End If
    End Sub

    ''' <summary>
    ''' Turns parallel column and value arrays into a parenthesised VALUES list. Each value is
    ''' formatted by the column's .NET type, which is read from a DataSet filled with the whole
    ''' table.
    ''' </summary>
    Private Function VolcadoRegistro(Tabla As String, columnas() As String, valores() As String) As String
        Dim Result As String = "", Result2 As String = ""
        Dim Ds As New DataSet

        Dim Da As New OleDbDataAdapter("SELECT * FROM " & Tabla, _conexion)
        Dim indice As Integer
        Ds.Reset()
        ' Fill loads every row of the table, not only the schema. The column types used below come
        ' from the DataTable named "Tabla" that this creates.
        Da.Fill(Ds, "Tabla")

        ' The range stops at UBound - 1, matching how Insert_BD_Local filled the arrays. Blank
        ' column slots are skipped.
        For indice = 0 To UBound(columnas) - 1
            If columnas(indice) <> "" Then
                ' The null-conditional leaves Nothing values untouched. Any single quote is
                ' replaced by "#&#" before the value is wrapped in quotes, so it cannot end the
                ' literal.
                If valores(indice)?.ToString.Contains("'") Then
                    valores(indice) = valores(indice).Replace("'", "#&#")
                End If

                ' Columns(name) is Nothing for a name not in the table, which throws here. Each
                ' name must match a table column exactly, including spaces.
                Select Case Ds.Tables("Tabla").Columns(columnas(indice)).DataType.ToString
                    ' Integer and Boolean values are emitted unquoted, exactly as given.
                    Case "System.Int16"
                        Result2 = Result2 & valores(indice) & ", "
                    Case "System.Int32"
                        Result2 = Result2 & valores(indice) & ", "
                    Case "System.Int64"
                        Result2 = Result2 & valores(indice) & ", "
                    Case "System.Boolean"
                        Result2 = Result2 & valores(indice) & ", "
                    ' Rewritten so the SQL always uses "." as the decimal point. With a ","
                    ' culture, "1.234,5" becomes "1234,5" and then "1234.5". Otherwise, "1,234.5"
                    ' becomes "1234.5".
                    Case "System.Double"
                        Dim elemento As String = valores(indice)
                        If separadorDecimal = "," Then
                            elemento = elemento.Replace(".", "")
                            elemento = elemento.Replace(",", ".")
                        Else
                            elemento = elemento.Replace(",", "")
                        End If
                        Result2 = Result2 & elemento & ", "

                    Case "System.Decimal"
                        ' An empty Decimal value is written as 0 so that the list keeps a valid
                        ' literal.
                        Result2 = Result2 & IIf(valores(indice).Length = 0, 0, valores(indice)) & ", "

                    ' Dates, chars, singles and every other type are emitted as quoted text in
                    ' whatever format the caller supplied.
                    Case "System.DateTime"
                        Result2 = Result2 & "'" & valores(indice) & "', "
                    Case "System.Char"
                        Result2 = Result2 & "'" & valores(indice) & "', "
                    Case "System.Single"
                        Result2 = Result2 & "'" & valores(indice) & "', "
                    Case Else
                        Result2 = Result2 & "'" & valores(indice) & "', "
                End Select
            End If
        Next indice

        ' Removes the trailing ", " from the last value and wraps the rest. For example, "'Ana',
        ' 30, " becomes "('Ana', 30)".
        Result2 = Mid(Result2, 1, Len(Result2) - 2)
        Result2 = "(" & Result2 & ")"
        Result = Result2
        Return Result
    End Function

    ''' <summary>
    ''' Same type rules as VolcadoRegistro, but emits "col=value" pairs for a SET clause without
    ''' trimming and without parentheses. For example, it gives "Nombre='Ana', Edad=30".
    ''' </summary>
    Private Function UpdateRegistro(Tabla As String, columnas() As String, valores() As String) As String
        Dim Result As String = "", Result2 As String = ""
        Dim Ds As New DataSet

        Dim Da As New OleDbDataAdapter("SELECT * FROM " & Tabla, _conexion)
        Dim indice As Integer
        Ds.Reset()
        Da.Fill(Ds, "Tabla")


        For indice = 0 To UBound(columnas) - 1
            If columnas(indice) <> "" Then
                If valores(indice)?.ToString.Contains("'") Then
                    valores(indice) = valores(indice).Replace("'", "#&#")
                End If

                Select Case Ds.Tables("Tabla").Columns(columnas(indice)).DataType.ToString

                    Case "System.Int16"
                        Result2 = Result2 & columnas(indice) & "=" & valores(indice) & ", "
                    Case "System.Int32"
                        Result2 = Result2 & columnas(indice) & "=" & valores(indice) & ", "
                    Case "System.Int64"
                        Result2 = Result2 & columnas(indice) & "=" & valores(indice) & ", "
                    Case "System.Boolean"
                        Result2 = Result2 & columnas(indice) & "=" & valores(indice) & ", "
                    Case "System.Double"
                        Dim elemento As String = valores(indice)
                        If separadorDecimal = "," Then
                            elemento = elemento.Replace(".", "")
                            elemento = elemento.Replace(",", ".")
                        Else
                            elemento = elemento.Replace(",", "")
                        End If

                        Result2 = Result2 & columnas(indice) & "=" & elemento & ", "

                    Case "System.Decimal"
                        Result2 = Result2 & columnas(indice) & "=" & IIf(valores(indice).Length = 0, 0, valores(indice)) & ", "

                    Case "System.DateTime"
                        Result2 = Result2 & columnas(indice) & "='" & valores(indice) & "', "
                    Case "System.Char"
                        Result2 = Result2 & columnas(indice) & "='" & valores(indice) & "', "
                    Case "System.Single"
                        Result2 = Result2 & columnas(indice) & "='" & valores(indice) & "', "
                    Case Else
                        Result2 = Result2 & columnas(indice) & "='" & valores(indice) & "', "
                End Select
            End If
        Next indice

        Result2 = Mid(Result2, 1, Len(Result2) - 2)
        Result = Result2
        Return Result
    End Function

    ''' <summary>
    ''' Like UpdateRegistro, but trims each column name before the type lookup and trims each value
    ''' before emitting it. For example, " Edad = 30 " yields "Edad=30".
    ''' </summary>
    Private Function UpdateRegistro_sintienda(Tabla As String, columnas() As String, valores() As String) As String
        Dim indice As Integer
        Dim Result As String = "", Result2 As String = ""
        Dim Ds As New DataSet

        Dim Da As New OleDbDataAdapter("SELECT * FROM " & Tabla, _conexion)
        Ds.Reset()
        Da.Fill(Ds, "Tabla")
        For indice = 0 To UBound(columnas) - 1
            If columnas(indice) <> "" Then
                If valores(indice)?.ToString.Contains("'") Then
                    valores(indice) = valores(indice).Replace("'", "#&#")
                End If
                ' The lookup uses the trimmed name, so names padded with spaces still resolve to
                ' their column.
                Select Case Ds.Tables("Tabla").Columns(Trim(columnas(indice))).DataType.ToString

                    Case "System.Int16"
                        Result2 = Result2 & Trim(columnas(indice)) & "=" & Trim(valores(indice)) & ", "
                    Case "System.Int32"
                        Result2 = Result2 & Trim(columnas(indice)) & "=" & Trim(valores(indice)) & ", "
                    Case "System.Int64"
                        Result2 = Result2 & Trim(columnas(indice)) & "=" & Trim(valores(indice)) & ", "
                    Case "System.Boolean"
                        Result2 = Result2 & Trim(columnas(indice)) & "=" & Trim(valores(indice)) & ", "
                    Case "System.Double"
                        Dim elemento As String = Trim(valores(indice))
                        If separadorDecimal = "," Then
                            elemento = elemento.Replace(".", "")
                            elemento = elemento.Replace(",", ".")
                        Else
                            elemento = elemento.Replace(",", "")
                        End If
                        Result2 = Result2 & Trim(columnas(indice)) & "=" & elemento & ", "

                    Case "System.Decimal"
                        Result2 = Result2 & Trim(columnas(indice)) & "=" & IIf(valores(indice).Length = 0, 0, Trim(valores(indice))) & ", "

                    Case "System.DateTime"
                        Result2 = Result2 & Trim(columnas(indice)) & "='" & Trim(valores(indice)) & "', "
                    Case "System.Char"
                        Result2 = Result2 & Trim(columnas(indice)) & "='" & Trim(valores(indice)) & "', "
                    Case "System.Single"
                        Result2 = Result2 & Trim(columnas(indice)) & "='" & Trim(valores(indice)) & "', "
                    Case Else
                        Result2 = Result2 & Trim(columnas(indice)) & "='" & Trim(valores(indice)) & "', "
                End Select
            End If
        Next indice

        Result2 = Mid(Result2, 1, Len(Result2) - 2)
        Result = Result2
        Return Result
    End Function

    ''' <summary>
    ''' Appends one INCIDENCIAS row. Without DetalleModificacion it records only the table,
    ''' condition, free text and author. With it, the row records old and new values, and only if a
    ''' change is detected.
    ''' </summary>
    Public Sub GenerarIncidencia(Tabla As String, condicion As String, cadenaValores As String, DetalleModificacion As String, codigoIncidencia As String, codEmpleado_Autor As Long, Optional textolibreincidencia As String = "")
        Dim IncidTipo As String = "", codigo1_anterior As String = "", codigo1_nuevo As String = "",
        codigo2_anterior As String = "", codigo2_nuevo As String = "", codigo3_anterior As String = "", codigo3_nuevo As String = "",
        dato_guardar2 As String = "", dato_guardar3 As String = ""
        Dim consulta As String
        consulta = ""
        If DetalleModificacion = "" Then
            ' The current date goes into Tipo and the time into TIMEINCID, both in the thread
            ' culture's short formats. Single quotes in the condition become ".." so they do not
            ' end the literal.
            consulta = "INSERT INTO INCIDENCIAS ( Tipo,TIMEINCID,CODIGO1,DETALLE2,DETALLE3,TEXTO_LIBRE,CODIGO5) VALUES ('" & System.DateTime.Now.ToShortDateString & "','" & System.DateTime.Now.ToShortTimeString & "', " & codigoIncidencia & ",'" & Tabla & "','" & Replace(condicion, "'", "..") & "','" & textolibreincidencia & "'," & codEmpleado_Autor & ")"
            GrabacionBD(consulta)
        Else
            ' DetalleModificacion must hold at least three ";"-separated parts, or indexing
            ' throws. The first part is the column to compare, and the second and third are extra
            ' columns, which may be empty to skip them.
            IncidTipo = Split(DetalleModificacion, ";")(0)
            dato_guardar2 = Split(DetalleModificacion, ";")(1)
            dato_guardar3 = Split(DetalleModificacion, ";")(2)
            ' The row is written only when at least one compared column differs. For example,
            ' stored Edad 30 and new "Edad=31" give DETALLE1_ANTERIOR "30" and DETALLE1_NUEVO
            ' "31".
            If GenerarTextoIncidenciaModifiacion(Tabla, condicion, cadenaValores, IncidTipo, codigo1_anterior, codigo1_nuevo, dato_guardar2, codigo2_anterior, codigo2_nuevo, dato_guardar3, codigo3_anterior, codigo3_nuevo) Then
                consulta = "INSERT INTO INCIDENCIAS ( Tipo,TIMEINCID,CODIGO1,DETALLE2,DETALLE3,CAMPO1,DETALLE1_ANTERIOR,DETALLE1_NUEVO,CAMPO2,DETALLE2_ANTERIOR,DETALLE2_NUEVO,CAMPO3,DETALLE3_ANTERIOR,DETALLE3_NUEVO,TEXTO_LIBRE,CODIGO5) VALUES ('" & System.DateTime.Now.ToShortDateString & "','" & System.DateTime.Now.ToShortTimeString & "', " & codigoIncidencia & ",'" & Tabla & "','" & Replace(condicion, "'", "..") & "','" & IncidTipo & "','" & codigo1_anterior & "','" & codigo1_nuevo & "','" & dato_guardar2 & "','" & codigo2_anterior & "','" & codigo2_nuevo & "','" & dato_guardar3 & "','" & codigo3_anterior & "','" & codigo3_nuevo & "','" & textolibreincidencia & "'," & codEmpleado_Autor & ")"
                GrabacionBD(consulta)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records a change or deletion with a per-code, per-condition sequence number. The number is
    ''' stored in DETALLE1_ANTERIOR, which is the same column
    ''' Obtener_IncidenciaINDEX_By_Incidencia_Condicion reads its maximum from.
    ''' </summary>
    Public Sub GuardarIncidenciaModificacionEliminacion(Tabla As String, condicion As String, dato1_anterior As String, dato1_nuevo As String, codigoIncidencia As String, codEmpleado_Autor As Long, Optional textolibreincidencia As String = "")
        Dim consulta As String
        consulta = ""
        ' The index must be computed before the INSERT, or the new row would count towards its own
        ' maximum.
        Dim index = Obtener_IncidenciaINDEX_By_Incidencia_Condicion(codigoIncidencia, condicion)

        consulta = "INSERT INTO INCIDENCIAS ( Tipo,TIMEINCID,CODIGO1,DETALLE2,DETALLE3,DETALLE1_ANTERIOR,DETALLE2_ANTERIOR,DETALLE2_NUEVO,TEXTO_LIBRE,CODIGO5) VALUES ('" & System.DateTime.Now.ToShortDateString & "','" & System.DateTime.Now.ToShortTimeString & "', " & codigoIncidencia & ",'" & Tabla & "','" & Replace(condicion, "'", "..") & "','" & index & "','" & dato1_anterior & "','" & dato1_nuevo & "','" & textolibreincidencia & "'," & codEmpleado_Autor & ")"
        GrabacionBD(consulta)
    End Sub

    ''' <summary>
    ''' Returns one more than the largest DETALLE1_ANTERIOR among rows with this code and condition,
    ''' or 1 when there are none. For example, a maximum of 4 gives 5.
    ''' </summary>
    Friend Function Obtener_IncidenciaINDEX_By_Incidencia_Condicion(codigoincidencia As String, condicionSQL As String) As Long
        Dim resultado As Long = 1
        ' The condition is transformed with the same quote-to-".." replacement used when storing
        ' DETALLE3, so the lookup matches stored rows.
        Dim consulta As String = "SELECT MAX(DETALLE1_ANTERIOR) AS VALOR FROM INCIDENCIAS WHERE CODIGO1 = '" & codigoincidencia & "' AND DETALLE3 = '" & Replace(condicionSQL, "'", "..") & "'"
        Dim dr As DataTableReader = ConsultaBD_DataTableReader(consulta)
        ' ConsultaBD_DataTableReader returns Nothing when the query fails, so this call relies on
        ' the query succeeding.
        If dr.Read Then
            If Not IsDBNull(dr("VALOR")) Then
                resultado = CLng(dr("VALOR") + 1)
            End If
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Reads the current values of up to three columns from the rows matching the condition. Each
    ''' one is compared with the new value taken from cadenaValores. When they differ, the old and
    ''' new texts are returned through the ByRef pairs, and the result is True.
    ''' </summary>
    Private Function GenerarTextoIncidenciaModifiacion(Tabla As String, condicion As String, cadenaValores As String, DetalleModificacion As String, ByRef codigo1_anterior As String, ByRef codigo1_nuevo As String,
                                                       ByVal dato_guardar2 As String, ByRef codigo2_anterior As String, ByRef codigo2_nuevo As String, ByVal dato_guardar3 As String, ByRef codigo3_anterior As String, ByRef codigo3_nuevo As String) As Boolean
        Dim result As Boolean = False
        Dim consulta As String
        ' The column list is the main column plus dato_guardar2 and dato_guardar3 when they are
        ' non-empty, so dr(1) and dr(2) exist only in those cases.
        consulta = "Select " & DetalleModificacion
        If dato_guardar2 <> "" Then
            consulta = consulta & ", " & dato_guardar2
        End If
        If dato_guardar3 <> "" Then
            consulta = consulta & ", " & dato_guardar3
        End If
        consulta = consulta & " From " & Tabla & " WHERE " & condicion
        Dim cadenaDatosguardar2_3 As String
        Dim dr As DataTableReader = ConsultaBD_DataTableReader(consulta)
        ' Only the first matching row is compared. If no row matches, nothing is set and False is
        ' returned.
        If dr.Read Then
            cadenaDatosguardar2_3 = Obtener_Datos_Guardar_2_3(cadenaValores, DetalleModificacion)
            On Error Resume Next
            Err.Clear()
            ' Str gives positive numbers a leading space, which Trim removes, and UCase matches
            ' the new value, which Obtener_Datos_Guardar_2_3 has already uppercased. Errors raised
            ' inside this test are suppressed by On Error Resume Next.
            If Trim(UCase(Str(dr(0)))) = Trim(cadenaDatosguardar2_3) Then

            Else
                codigo1_anterior = UCase(Str(dr(0)))
                codigo1_nuevo = cadenaDatosguardar2_3
                result = True
            End If
            ' The second comparison uses plain Strings.Trim without Str or UCase. It can also mark
            ' a difference and overwrite the old value with the untransformed text.
            If Err IsNot Nothing Then
                If Trim(Strings.Trim(dr(0))) = Trim(cadenaDatosguardar2_3) Then

                Else
                    codigo1_anterior = Strings.Trim(dr(0))
                    codigo1_nuevo = cadenaDatosguardar2_3
                    result = True
                End If
            End If


            ' Restores normal exception handling before the optional second and third columns,
            ' which repeat the same two-step comparison on dr(1) and dr(2).
            On Error GoTo 0
            If dato_guardar2 <> "" Then
                cadenaDatosguardar2_3 = Obtener_Datos_Guardar_2_3(cadenaValores, dato_guardar2)
                On Error Resume Next
                Err.Clear()
                If Trim(UCase(Str(dr(1)))) = Trim(cadenaDatosguardar2_3) Then

                Else
                    codigo2_anterior = UCase(Str(dr(1)))
                    codigo2_nuevo = cadenaDatosguardar2_3
                    result = True
                End If
                If Err IsNot Nothing Then
                    If Trim(Strings.Trim(dr(1))) = Trim(cadenaDatosguardar2_3) Then

                    Else
                        codigo2_anterior = Strings.Trim(dr(1))
                        codigo2_nuevo = cadenaDatosguardar2_3
                        result = True
                    End If
                End If
                On Error GoTo 0
            End If
            If dato_guardar3 <> "" Then
                cadenaDatosguardar2_3 = Obtener_Datos_Guardar_2_3(cadenaValores, dato_guardar3)
                On Error Resume Next
                Err.Clear()
                If Trim(UCase(Str(dr(2)))) = Trim(cadenaDatosguardar2_3) Then

                Else
                    codigo3_anterior = UCase(Str(dr(2)))
                    codigo3_nuevo = cadenaDatosguardar2_3
                    result = True
                End If
                If Err IsNot Nothing Then
                    If Trim(Strings.Trim(dr(2))) = Trim(Obtener_Datos_Guardar_2_3(cadenaValores, dato_guardar3)) Then

                    Else
                        codigo3_anterior = Strings.Trim(dr(2))
                        codigo3_nuevo = cadenaDatosguardar2_3
                        result = True
                    End If
                End If

                On Error GoTo 0
            End If
        End If

        dr.Close()
        ' Every "$$" in the returned texts becomes "..". This is the same substitution applied to
        ' single quotes in the condition when it is stored.
        codigo1_anterior = Replace(codigo1_anterior, "$$", "..")
        codigo1_nuevo = Replace(codigo1_nuevo, "$$", "..")
        codigo2_anterior = Replace(codigo2_anterior, "$$", "..")
        codigo2_nuevo = Replace(codigo2_nuevo, "$$", "..")
        codigo3_anterior = Replace(codigo3_anterior, "$$", "..")
        codigo3_nuevo = Replace(codigo3_nuevo, "$$", "..")
        Return result
    End Function


    ''' <summary>
    ''' Looks up one column in a "col=value, col=value" list, such as the SET text built by
    ''' UpdateRegistro. It returns that value uppercased and trimmed, with one leading and one
    ''' trailing quote removed. For example, "Nombre='Ana', Edad=30" searched for "nombre" gives
    ''' "ANA". If the column is not found, it returns "".
    ''' </summary>
    Private Function Obtener_Datos_Guardar_2_3(cadenaValores As String, cadenaBuscada As String) As String
        Dim ArrayValores() As String, posicion As Integer
        Dim Sw_Esta As Boolean = False, subCadena As String = ""
        ArrayValores = Split(cadenaValores, ",")
        posicion = 0
        ' With several entries, the loop stops at the first name match, compared
        ' case-insensitively after trimming. A single entry is checked directly in the Else
        ' branch.
        If UBound(ArrayValores) > 0 Then
            While posicion <= UBound(ArrayValores) And Sw_Esta = False
                If Trim(UCase(Split(ArrayValores(posicion), "=")(0))) = UCase(cadenaBuscada) Then
                    subCadena = UCase(Split(ArrayValores(posicion), "=")(1))
                    subCadena = Trim(subCadena)
                    ' The quotes are stripped after trimming, so " 'Ana'" still loses both quotes.
                    If Left(subCadena, 1) = "'" Then
                        subCadena = Mid(subCadena, 2)
                    End If
                    If Right(subCadena, 1) = "'" Then
                        subCadena = Mid(subCadena, 1, Len(subCadena) - 1)
                    End If
                    Sw_Esta = True
                Else
                    posicion = posicion + 1
                End If
            End While
        Else
            If Trim(UCase(Split(ArrayValores(posicion), "=")(0))) = UCase(cadenaBuscada) Then
                subCadena = UCase(Split(ArrayValores(posicion), "=")(1))
                subCadena = Trim(subCadena)
                If Left(subCadena, 1) = "'" Then
                    subCadena = Mid(subCadena, 2)
                End If
                If Right(subCadena, 1) = "'" Then
                    subCadena = Mid(subCadena, 1, Len(subCadena) - 1)
                End If
            End If
        End If

        Return subCadena
    End Function

    ''' <summary>
    ''' Appends the executed statement as one line to a script file beside the assembly. The file is
    ''' central.sql for tienda "CENTRAL" and migracion.sql for every other value. All ";" characters
    ''' are removed first, including any inside values.
    ''' </summary>
    Private Sub Moldeo_consulta(cadenaGuardar As String, tienda As String)
        cadenaGuardar = Replace(cadenaGuardar, ";", "")
        Dim MIGRACAP As String, fich As String
        MIGRACAP = ObtenerDirectorioEjecutable(False)
        Dim IdFichero As Integer = FreeFile()
        If tienda = "CENTRAL" Then
            fich = Path.Combine(MIGRACAP, "central.sql")
        Else
            fich = Path.Combine(MIGRACAP, "migracion.sql")
        End If
        Dim sw2 As StreamWriter
        ' The True argument opens the file in append mode and creates it if it is missing, so each
        ' call adds one line.
        sw2 = New StreamWriter(fich, True)
        sw2.WriteLine(cadenaGuardar)
        sw2.Close()
    End Sub

    ''' <summary>
    ''' Returns the uppercased database file name up to its first ".". For example,
    ''' "C:\BBDD\scf.mdb" gives "SCF". Workgroup connections use the connection's Database property
    ''' instead.
    ''' </summary>
    Public Function obtenerNombreBD() As String
        Dim NombreBD As String = ""
        NombreBD = Split(Path.GetFileName(_conexion.DataSource), ".")(0)
        If LCase(_conexion.ConnectionString).Contains("sscf.mdw") Or LCase(_conexion.ConnectionString).Contains("sgtbt.mdw") Then
            NombreBD = _conexion.Database
        End If
        Return UCase(NombreBD)
    End Function

    Private Function ObtenerDirectorioEjecutable(Optional ByVal appendBackslash As Boolean = False) As String
        ' GetCallingAssembly is evaluated from within this class, and the result has no trailing
        ' separator unless appendBackslash is True.
        Dim result As String = Path.GetDirectoryName(Assembly.GetCallingAssembly.Location)
        If appendBackslash Then result &= "\"
        Return result
    End Function

End Class
