' Stand-in for ADODB (COM ActiveX Data Objects), which is not to be had here: only the members the
' program calls. It hands every statement on to MariaDB through MySqlConnector, after
' SqlDialect.Translate has rewritten the T-SQL that MariaDB cannot run.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.CompilerServices
Imports MySqlConnector

Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockOptimistic = 3
    End Enum

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adBoolean = 11
        adTinyInt = 16
        adBigInt = 20
        adGUID = 72
        adNumeric = 131
        adDBTimeStamp = 135
        adVarChar = 200
        adVarWChar = 202
        adLongVarBinary = 205
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
        adCmdStoredProc = 4
        adCmdUnknown = 8
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum StreamTypeEnum
        adTypeBinary = 1
    End Enum

    Public Enum SaveOptionsEnum
        adSaveCreateNotExist = 1
        adSaveCreateOverWrite = 2
    End Enum

    Public Enum CursorLocationEnum
        adUseClient = 3
    End Enum

    Public Enum ConnectModeEnum
        adModeShareDenyNone = 16
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum EditModeEnum
        adEditNone = 0
        adEditInProgress = 1
        adEditAdd = 2
    End Enum

    Public Class Connection
        Public Property CursorLocation As CursorLocationEnum
        Public Property Provider As String
        Public Property Mode As ConnectModeEnum
        Friend Db As MySqlConnection
        Private Livello As Integer

        ''' <summary>
        ''' Takes an ODBC/OLE DB style string (Driver/Provider are ignored). An Excel file through
        ''' the ACE/Jet provider has no driver here: nothing is opened for it.
        ''' </summary>
        Public Sub Open(ConnectionString As String)
            ' Opening a Connection that is already open builds a new MySqlConnection here and
            ' leaves the old one open, whereas ADO raises an error when Open is called on an open
            ' Connection.
            Dim Origine As New DbConnectionStringBuilder()
            Origine.ConnectionString = ConnectionString
            Dim Dest As New MySqlConnectionStringBuilder()
            For Each Chiave As String In Origine.Keys
                Dim Valore As String = CStr(Origine(Chiave))
                Select Case Chiave.ToLowerInvariant()
                    Case "provider"
                        If Regex.IsMatch(Valore, "ACE\.OLEDB|Jet\.OLEDB", RegexOptions.IgnoreCase) Then Return
                    Case "server", "data source", "address", "host"
                        ' SQL Server writes the port after a comma.
                        Dim Parti() As String = Valore.Split(","c)
                        Dest.Server = Parti(0).Trim()
                        If Parti.Length > 1 Then Dest.Port = CUInt(Parti(1).Trim())
                    Case "port" : Dest.Port = CUInt(Valore)
                    Case "database", "initial catalog" : Dest.Database = Valore
                    Case "uid", "user id", "user" : Dest.UserID = Valore
                    Case "pwd", "password" : Dest.Password = Valore
                End Select
            Next
            ' Zero dates come back as Date; TINYINT flags stay numbers (the code compares them with 0/1).
            Dest.ConvertZeroDateTime = True
            Dest.TreatTinyAsBoolean = False
            ' Reports hand their values on as session variables (Set @X = ?) to the query they print.
            Dest.AllowUserVariables = True
            Db = New MySqlConnection(Dest.ConnectionString)
            Db.Open()
            Comando("SET SESSION sql_mode='MSSQL'", False).ExecuteNonQuery()
        End Sub

        Public Sub Close()
            ' A Connection that was never opened closes quietly here, whereas ADO raises an error
            ' when Close is called on a closed Connection.
            If Db IsNot Nothing Then Db.Close()
        End Sub

        Public Sub Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing)
            ' In ADO, Connection.Execute is a function that returns a Recordset of the statement's
            ' rows. Here it is a Sub that runs the text as a non-query, so no rows can be read
            ' back through it.
            RecordsAffected = Comando(CommandText).ExecuteNonQuery()
        End Sub

        ' Nested levels become savepoints of the one transaction.
        Public Sub BeginTrans()
            ' ADO's BeginTrans is a function that returns the new nesting level. Here it returns
            ' nothing, though Livello keeps the same count.
            Livello += 1
            Comando(If(Livello = 1, "START TRANSACTION", "SAVEPOINT adodb_" & Livello), False).ExecuteNonQuery()
        End Sub

        Public Sub CommitTrans()
            Comando(If(Livello <= 1, "COMMIT", "RELEASE SAVEPOINT adodb_" & Livello), False).ExecuteNonQuery()
            Livello = Math.Max(0, Livello - 1)
        End Sub

        Public Sub RollbackTrans()
            Comando(If(Livello <= 1, "ROLLBACK", "ROLLBACK TO SAVEPOINT adodb_" & Livello), False).ExecuteNonQuery()
            Livello = Math.Max(0, Livello - 1)
        End Sub

        Friend Function Comando(Sql As String, Optional Traduci As Boolean = True) As MySqlCommand
            Return New MySqlCommand(If(Traduci, SqlDialect.Translate(Sql), Sql), Db)
        End Function
    End Class

    Public Class Recordset
        Private Righe As List(Of Object())
        Private Posizione As Integer
        Private Conn As Connection
        Private Tabella As String
        Private Chiavi As New List(Of Integer)
        Private AutoIncremento As Integer = -1
        Private Originale As Object()
        Private Nuova As Boolean
        Friend Nomi As New List(Of String)
        Friend Tipi As New List(Of Type)
        Friend Cambiati As New HashSet(Of Integer)
        Private _Fields As Fields

        Public Sub Open(Source As Object, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            ' CursorType, LockType and Options are ignored here. Every Recordset is read in full
            ' and can always be edited, so Update writes even after adLockReadOnly, where ADO
            ' would refuse the change.
            If Righe IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            If TypeOf Source Is Command Then
                Dim Cmd As Command = DirectCast(Source, Command)
                Carica(Cmd.ActiveConnection, Cmd.Prepara())
            Else
                ' ADO also accepts a connection string as ActiveConnection. Here the argument must
                ' already be a Connection, or the DirectCast fails.
                Carica(DirectCast(ActiveConnection, Connection), DirectCast(ActiveConnection, Connection).Comando(CStr(Source)))
            End If
        End Sub

        ' Reads the whole result, so other statements can run on the same connection meanwhile.
        Friend Sub Carica(C As Connection, Cmd As MySqlCommand)
            Conn = C
            Nomi.Clear() : Tipi.Clear() : Chiavi.Clear() : Cambiati.Clear()
            AutoIncremento = -1 : Nuova = False : Originale = Nothing
            Using Lettore As MySqlDataReader = Cmd.ExecuteReader()
                If Lettore.FieldCount = 0 Then Return
                Dim Schema As DataTable = Lettore.GetSchemaTable()
                For i As Integer = 0 To Lettore.FieldCount - 1
                    Nomi.Add(Lettore.GetName(i))
                    Tipi.Add(Lettore.GetFieldType(i))
                    If CBool(Schema.Rows(i)("IsKey")) Then Chiavi.Add(i)
                    If CBool(Schema.Rows(i)("IsAutoIncrement")) Then AutoIncremento = i
                Next
                Righe = New List(Of Object())
                Do While Lettore.Read()
                    Dim Riga(Lettore.FieldCount - 1) As Object
                    Lettore.GetValues(Riga)
                    Righe.Add(Riga)
                Loop
            End Using
            Dim M As Match = Regex.Match(Cmd.CommandText, "^\s*SELECT\s+\*\s+FROM\s+([\w.`]+)\s*(WHERE\b|ORDER\b|$)", RegexOptions.IgnoreCase)
            ' Only text of the form SELECT * FROM table, optionally followed by WHERE or ORDER,
            ' yields a table name. Any other query leaves Tabella Nothing, so Update and Delete
            ' have no table to write to, whereas ADO can update many other single-table queries.
            Tabella = If(M.Success, M.Groups(1).Value, Nothing)
            Posizione = 0
            _Fields = New Fields(Me)
        End Sub

        Public Sub Close()
            If Righe Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            ' Pending edits are dropped here without being written, whereas ADO raises an error
            ' when Close is called while an edit is in progress.
            Righe = Nothing
        End Sub

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Righe Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public ReadOnly Property EditMode As EditModeEnum
            Get
                Return If(Nuova, EditModeEnum.adEditAdd, If(Cambiati.Count > 0, EditModeEnum.adEditInProgress, EditModeEnum.adEditNone))
            End Get
        End Property

        ' Puts back the values of the current row as they were before the edit, or drops the new row.
        Public Sub CancelUpdate()
            If Nuova Then
                Righe.RemoveAt(Posizione)
                ' After AddNew is cancelled, the position moves past the last row, so EOF is True.
                ' ADO instead returns to the record that was current before AddNew.
                Posizione = Righe.Count
            ElseIf Originale IsNot Nothing Then
                Righe(Posizione) = Originale
            End If
            Cambiati.Clear() : Originale = Nothing : Nuova = False
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Posizione >= Righe.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                ' This is always the number of rows read, whereas ADO gives -1 for a forward-only
                ' cursor. Here the cursor type is ignored.
                Return Righe.Count
            End Get
        End Property

        ' The current row's place, from 1; past the last row, adPosEOF (-3).
        Public ReadOnly Property AbsolutePosition As Integer
            Get
                Return If(Posizione >= Righe.Count, -3, Posizione + 1)
            End Get
        End Property

        Public Sub MoveNext()
            If Cambiati.Count > 0 Then Update()
            ' When EOF is already True, MoveNext just keeps counting up here, whereas ADO raises
            ' an error.
            Posizione += 1
        End Sub

        Public Sub MoveFirst()
            If Cambiati.Count > 0 Then Update()
            Posizione = 0
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return _Fields
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return _Fields(Index)
            End Get
        End Property

        Friend Property Valore(Colonna As Integer) As Object
            Get
                If Righe Is Nothing OrElse Posizione >= Righe.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
                Return Righe(Posizione)(Colonna)
            End Get
            Set(value As Object)
                Dim Riga As Object() = Righe(Posizione)
                If Originale Is Nothing AndAlso Not Nuova Then Originale = CType(Riga.Clone(), Object())
                If value Is Nothing Then value = DBNull.Value
                If Tipi(Colonna) Is GetType(Date) AndAlso TypeOf value Is String Then value = SqlDialect.TextToDate(CStr(value))
                Riga(Colonna) = value
                Cambiati.Add(Colonna)
            End Set
        End Property

        Public Sub AddNew()
            If Cambiati.Count > 0 Then Update()
            Righe.Add(Enumerable.Repeat(Of Object)(DBNull.Value, Nomi.Count).ToArray())
            Posizione = Righe.Count - 1
            Nuova = True
        End Sub

        Public Sub Update()
            Dim Cmd As MySqlCommand = Conn.Comando("", False)
            Dim Riga As Object() = Righe(Posizione)
            Dim Colonne As New List(Of Integer)(Cambiati)
            If Nuova Then
                Cmd.CommandText = "INSERT INTO " & Tabella & " (" & String.Join(", ", Colonne.Select(Function(c) "`" & Nomi(c) & "`")) &
                    ") VALUES (" & String.Join(", ", Colonne.Select(Function(c) Parametro(Cmd, Riga(c)))) & ")"
            ElseIf Colonne.Count > 0 Then
                Cmd.CommandText = "UPDATE " & Tabella & " SET " & String.Join(", ", Colonne.Select(Function(c) "`" & Nomi(c) & "` = " & Parametro(Cmd, Riga(c)))) & Dove(Cmd, Originale)
            Else
                Return
            End If
            Cmd.ExecuteNonQuery()
            If Nuova AndAlso AutoIncremento >= 0 AndAlso Not Cambiati.Contains(AutoIncremento) Then Riga(AutoIncremento) = Cmd.LastInsertedId
            Cambiati.Clear() : Originale = Nothing : Nuova = False
        End Sub

        ' Deletes the current row in the table; it stays in place, so MoveNext goes on to the next.
        Public Sub Delete()
            Dim Cmd As MySqlCommand = Conn.Comando("", False)
            Cmd.CommandText = "DELETE FROM " & Tabella & Dove(Cmd, If(Originale, Righe(Posizione)))
            Cmd.ExecuteNonQuery()
            Cambiati.Clear() : Originale = Nothing : Nuova = False
        End Sub

        ' The row is found by its primary key, or by all its original values when it has none.
        Private Function Dove(Cmd As MySqlCommand, Riga As Object()) As String
            Dim Colonne As IEnumerable(Of Integer) = If(Chiavi.Count > 0, Chiavi, Enumerable.Range(0, Nomi.Count))
            Return " WHERE " & String.Join(" AND ", Colonne.Select(Function(c) "`" & Nomi(c) & "` <=> " & Parametro(Cmd, Riga(c)))) & " LIMIT 1"
        End Function

        Private Shared Function Parametro(Cmd As MySqlCommand, Valore As Object) As String
            Dim Nome As String = "@p" & Cmd.Parameters.Count
            Cmd.Parameters.AddWithValue(Nome, Valore)
            Return Nome
        End Function
    End Class

    Public Class Fields
        Private ReadOnly Elenco As New List(Of Field)

        Friend Sub New(Rs As Recordset)
            For i As Integer = 0 To Rs.Nomi.Count - 1
                Elenco.Add(New Field(Rs, i))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Elenco.Count
            End Get
        End Property

        ' By position (from 0) or by name, ignoring case; with repeated names the first one.
        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    Dim Trovato As Field = Elenco.Find(Function(f) String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If Trovato Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & CStr(Index))
                    Return Trovato
                End If
                Return Elenco(CInt(Index))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A column of the current row. As in COM, where Value is the default member, the Field can be
    ''' used as its value: it converts (IConvertible, CType) and has the Visual Basic operators.
    ''' </summary>
    Public Class Field
        Implements IConvertible, IFormattable
        Private ReadOnly Rs As Recordset
        Private ReadOnly Colonna As Integer

        Friend Sub New(R As Recordset, C As Integer)
            Rs = R : Colonna = C
        End Sub

        Public Property Value As Object
            Get
                Return Rs.Valore(Colonna)
            End Get
            Set(v As Object)
                Rs.Valore(Colonna) = V_(v)
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Rs.Nomi(Colonna)
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Select Case System.Type.GetTypeCode(Rs.Tipi(Colonna))
                    Case TypeCode.Int16, TypeCode.UInt16 : Return DataTypeEnum.adSmallInt
                    Case TypeCode.Int32, TypeCode.UInt32 : Return DataTypeEnum.adInteger
                    Case TypeCode.Int64, TypeCode.UInt64 : Return DataTypeEnum.adBigInt
                    Case TypeCode.Byte, TypeCode.SByte : Return DataTypeEnum.adTinyInt
                    Case TypeCode.Single : Return DataTypeEnum.adSingle
                    Case TypeCode.Double : Return DataTypeEnum.adDouble
                    Case TypeCode.Decimal : Return DataTypeEnum.adNumeric
                    Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                    Case TypeCode.DateTime : Return DataTypeEnum.adDBTimeStamp
                    Case TypeCode.String : Return DataTypeEnum.adVarWChar
                End Select
                Return If(Rs.Tipi(Colonna) Is GetType(Guid), DataTypeEnum.adGUID, DataTypeEnum.adLongVarBinary)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Value.ToString()
        End Function

        Public Overloads Function ToString(Format As String, p As IFormatProvider) As String Implements IFormattable.ToString
            Return If(TypeOf Value Is IFormattable, DirectCast(Value, IFormattable).ToString(Format, p), Value.ToString())
        End Function

        Private Shared Function V_(x As Object) As Object
            Return If(TypeOf x Is Field, DirectCast(x, Field).Value, x)
        End Function

        Private ReadOnly Property Ic As IConvertible
            Get
                Return CType(Value, IConvertible)
            End Get
        End Property

        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Return Convert.GetTypeCode(Value)
        End Function
        Public Function ToBoolean(p As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return Conversions.ToBoolean(Value)
        End Function
        Public Function ToChar(p As IFormatProvider) As Char Implements IConvertible.ToChar
            Return Ic.ToChar(p)
        End Function
        Public Function ToSByte(p As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return Ic.ToSByte(p)
        End Function
        Public Function ToByte(p As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return Ic.ToByte(p)
        End Function
        Public Function ToInt16(p As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return Ic.ToInt16(p)
        End Function
        Public Function ToUInt16(p As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return Ic.ToUInt16(p)
        End Function
        Public Function ToInt32(p As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return Ic.ToInt32(p)
        End Function
        Public Function ToUInt32(p As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return Ic.ToUInt32(p)
        End Function
        Public Function ToInt64(p As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return Ic.ToInt64(p)
        End Function
        Public Function ToUInt64(p As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return Ic.ToUInt64(p)
        End Function
        Public Function ToSingle(p As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return Ic.ToSingle(p)
        End Function
        Public Function ToDouble(p As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return Ic.ToDouble(p)
        End Function
        Public Function ToDecimal(p As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return Ic.ToDecimal(p)
        End Function
        Public Function ToDateTime(p As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return Ic.ToDateTime(p)
        End Function
        Public Overloads Function ToString(p As IFormatProvider) As String Implements IConvertible.ToString
            Return Ic.ToString(p)
        End Function
        Public Function ToType(t As Type, p As IFormatProvider) As Object Implements IConvertible.ToType
            Return Ic.ToType(t, p)
        End Function

        Public Shared Narrowing Operator CType(f As Field) As String
            Return Conversions.ToString(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Integer
            Return Conversions.ToInteger(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Long
            Return Conversions.ToLong(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Short
            Return Conversions.ToShort(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Double
            Return Conversions.ToDouble(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Single
            Return Conversions.ToSingle(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Decimal
            Return Conversions.ToDecimal(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Date
            Return Conversions.ToDate(f.Value)
        End Operator
        Public Shared Narrowing Operator CType(f As Field) As Boolean
            Return Conversions.ToBoolean(f.Value)
        End Operator

        Public Shared Operator &(a As Field, b As Object) As Object
            Return Operators.ConcatenateObject(a.Value, V_(b))
        End Operator
        Public Shared Operator &(a As Object, b As Field) As Object
            Return Operators.ConcatenateObject(V_(a), b.Value)
        End Operator
        Public Shared Operator &(a As Field, b As Field) As Object
            Return Operators.ConcatenateObject(a.Value, b.Value)
        End Operator
        Public Shared Operator +(a As Field, b As Object) As Object
            Return Operators.AddObject(a.Value, V_(b))
        End Operator
        Public Shared Operator +(a As Object, b As Field) As Object
            Return Operators.AddObject(V_(a), b.Value)
        End Operator
        Public Shared Operator +(a As Field, b As Field) As Object
            Return Operators.AddObject(a.Value, b.Value)
        End Operator
        Public Shared Operator -(a As Field, b As Object) As Object
            Return Operators.SubtractObject(a.Value, V_(b))
        End Operator
        Public Shared Operator -(a As Object, b As Field) As Object
            Return Operators.SubtractObject(V_(a), b.Value)
        End Operator
        Public Shared Operator -(a As Field, b As Field) As Object
            Return Operators.SubtractObject(a.Value, b.Value)
        End Operator
        Public Shared Operator *(a As Field, b As Object) As Object
            Return Operators.MultiplyObject(a.Value, V_(b))
        End Operator
        Public Shared Operator *(a As Object, b As Field) As Object
            Return Operators.MultiplyObject(V_(a), b.Value)
        End Operator
        Public Shared Operator *(a As Field, b As Field) As Object
            Return Operators.MultiplyObject(a.Value, b.Value)
        End Operator
        Public Shared Operator /(a As Field, b As Object) As Object
            Return Operators.DivideObject(a.Value, V_(b))
        End Operator
        Public Shared Operator /(a As Object, b As Field) As Object
            Return Operators.DivideObject(V_(a), b.Value)
        End Operator
        Public Shared Operator /(a As Field, b As Field) As Object
            Return Operators.DivideObject(a.Value, b.Value)
        End Operator
        Public Shared Operator -(a As Field) As Object
            Return Operators.NegateObject(a.Value)
        End Operator
        Public Shared Operator Not(a As Field) As Object
            Return Operators.NotObject(a.Value)
        End Operator
        Public Shared Operator =(a As Field, b As Object) As Object
            Return Operators.CompareObjectEqual(a.Value, V_(b), False)
        End Operator
        Public Shared Operator =(a As Object, b As Field) As Object
            Return Operators.CompareObjectEqual(V_(a), b.Value, False)
        End Operator
        Public Shared Operator =(a As Field, b As Field) As Object
            Return Operators.CompareObjectEqual(a.Value, b.Value, False)
        End Operator
        Public Shared Operator <>(a As Field, b As Object) As Object
            Return Operators.CompareObjectNotEqual(a.Value, V_(b), False)
        End Operator
        Public Shared Operator <>(a As Object, b As Field) As Object
            Return Operators.CompareObjectNotEqual(V_(a), b.Value, False)
        End Operator
        Public Shared Operator <>(a As Field, b As Field) As Object
            Return Operators.CompareObjectNotEqual(a.Value, b.Value, False)
        End Operator
        Public Shared Operator <(a As Field, b As Object) As Object
            Return Operators.CompareObjectLess(a.Value, V_(b), False)
        End Operator
        Public Shared Operator <(a As Object, b As Field) As Object
            Return Operators.CompareObjectLess(V_(a), b.Value, False)
        End Operator
        Public Shared Operator <(a As Field, b As Field) As Object
            Return Operators.CompareObjectLess(a.Value, b.Value, False)
        End Operator
        Public Shared Operator >(a As Field, b As Object) As Object
            Return Operators.CompareObjectGreater(a.Value, V_(b), False)
        End Operator
        Public Shared Operator >(a As Object, b As Field) As Object
            Return Operators.CompareObjectGreater(V_(a), b.Value, False)
        End Operator
        Public Shared Operator >(a As Field, b As Field) As Object
            Return Operators.CompareObjectGreater(a.Value, b.Value, False)
        End Operator
        Public Shared Operator <=(a As Field, b As Object) As Object
            Return Operators.CompareObjectLessEqual(a.Value, V_(b), False)
        End Operator
        Public Shared Operator <=(a As Object, b As Field) As Object
            Return Operators.CompareObjectLessEqual(V_(a), b.Value, False)
        End Operator
        Public Shared Operator <=(a As Field, b As Field) As Object
            Return Operators.CompareObjectLessEqual(a.Value, b.Value, False)
        End Operator
        Public Shared Operator >=(a As Field, b As Object) As Object
            Return Operators.CompareObjectGreaterEqual(a.Value, V_(b), False)
        End Operator
        Public Shared Operator >=(a As Object, b As Field) As Object
            Return Operators.CompareObjectGreaterEqual(V_(a), b.Value, False)
        End Operator
        Public Shared Operator >=(a As Field, b As Field) As Object
            Return Operators.CompareObjectGreaterEqual(a.Value, b.Value, False)
        End Operator
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdUnknown
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            ' Name, Type, Direction and Size are dropped. The value goes to MySqlConnector as
            ' given and is matched to the ? markers by order only, whereas ADO uses the declared
            ' type and size.
            Return New Parameter With {.Value = Value}
        End Function

        ' Rows come back in an open Recordset; a statement without rows gives a closed one.
        Public Function Execute() As Recordset
            Dim Rs As New Recordset
            Rs.Carica(ActiveConnection, Prepara())
            Return Rs
        End Function

        ' A stored procedure becomes CALL name(?, …); the ? markers take the parameters in order.
        Friend Function Prepara() As MySqlCommand
            Dim Testo As String = CommandText
            If CommandType = CommandTypeEnum.adCmdStoredProc Then Testo = "CALL " & CommandText & "(" & String.Join(", ", Parameters.Elenco.Select(Function(p) "?")) & ")"
            Dim Cmd As MySqlCommand = ActiveConnection.Comando(Testo)
            For Each P As Parameter In Parameters.Elenco
                Dim V As Object = If(P.Value, DBNull.Value)
                ' A date given as dd/MM/yyyy text goes as a date, as SQL Server took it for a date column.
                If TypeOf V Is String AndAlso Regex.IsMatch(CStr(V), "^\d{1,2}/\d{1,2}/\d{4}$") Then V = SqlDialect.TextToDate(CStr(V))
                Cmd.Parameters.Add(New MySqlParameter With {.Value = V})
            Next
            Return Cmd
        End Function
    End Class

    Public Class Parameters
        Friend ReadOnly Elenco As New List(Of Parameter)

        Public Sub Append(Obj As Parameter)
            Elenco.Add(Obj)
        End Sub
    End Class

    Public Class Parameter
        Public Property Value As Object
    End Class

    Public Class Stream
        Private Dati As MemoryStream
        Public Property Type As StreamTypeEnum

        Public Sub Open()
            Dati = New MemoryStream()
        End Sub

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Dati Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public ReadOnly Property Size As Integer
            Get
                Return CInt(Dati.Length)
            End Get
        End Property

        Public Sub Write(Buffer As Object)
            Dim B As Byte() = CType(If(TypeOf Buffer Is Field, DirectCast(Buffer, Field).Value, Buffer), Byte())
            Dati.Write(B, 0, B.Length)
        End Sub

        Public Sub SaveToFile(FileName As String, Optional Options As SaveOptionsEnum = SaveOptionsEnum.adSaveCreateNotExist)
            Using F As New FileStream(FileName, If(Options = SaveOptionsEnum.adSaveCreateOverWrite, FileMode.Create, FileMode.CreateNew))
                Dati.WriteTo(F)
            End Using
        End Sub

        Public Sub Close()
            Dati = Nothing
        End Sub
    End Class

End Namespace
