''' <summary>
''' Stands in for SQL Server: a TDS data type (int, bigint, smallint, tinyint, bit, float, nvarchar,
''' varbinary, binary) as its TYPE_INFO and values go on the wire.
''' </summary>
Public Class TdsType
    Public Const IntN As Byte = &H26
    Public Const BitN As Byte = &H68
    Public Const FltN As Byte = &H6D
    Public Const NVarChar As Byte = &HE7
    Public Const VarBinary As Byte = &HA5
    Public Const Binary As Byte = &HAD
    ''' <summary>SQL_Latin1_General_CP1_CI_AS.</summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Const Max As Integer = &HFFFF

    Public Id As Byte
    Public MaxLen As Integer

    Public Sub New(Id As Byte, MaxLen As Integer)
        Me.Id = Id
        Me.MaxLen = MaxLen
    End Sub

    Private ReadOnly Property IsFixed As Boolean
        Get
            Return Id = IntN OrElse Id = BitN OrElse Id = FltN
        End Get
    End Property

    ''' <summary>
    ''' The column's type from its declared SQLite type; an INT column whose values pass Int32 is bigint.
    ''' Microsoft.Data.Sqlite names an expression's type after its first value (INTEGER, REAL, TEXT or
    ''' BLOB), so those go by the first value that is not NULL.
    ''' </summary>
    Public Shared Function ForColumn(Declared As String, Values As IEnumerable(Of Object)) As TdsType
        Declared = If(Declared, String.Empty).ToUpperInvariant()
        If {"", "INTEGER", "REAL", "TEXT", "BLOB"}.Contains(Declared) Then
            Dim first As Object = Values.FirstOrDefault(Function(v) Not TypeOf v Is DBNull)
            Declared = If(TypeOf first Is Long, "INT", If(TypeOf first Is Double, "FLOAT", If(TypeOf first Is Byte(), "VARBINARY", "NVARCHAR")))
        End If
        If Declared.Contains("BIGINT") Then Return New TdsType(IntN, 8)
        If Declared.Contains("SMALLINT") Then Return New TdsType(IntN, 2)
        If Declared.Contains("TINYINT") Then Return New TdsType(IntN, 1)
        If Declared = "BIT" Then Return New TdsType(BitN, 1)
        If Declared.Contains("INT") Then
            Dim fits As Boolean = Values.All(Function(v) Not TypeOf v Is Long OrElse (CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue))
            Return New TdsType(IntN, If(fits, 4, 8))
        End If
        If Declared.Contains("REAL") OrElse Declared.Contains("FLOA") OrElse Declared.Contains("DOUB") Then Return New TdsType(FltN, 8)
        If Declared.Contains("BLOB") OrElse Declared.Contains("BINARY") OrElse Declared.Contains("ROWVERSION") Then Return New TdsType(VarBinary, Max)
        ' Any other declared type, dates and decimals included, goes out as nvarchar(max) text in
        ' this stub, whereas SQL Server sends such columns with their own types.
        Return New TdsType(NVarChar, Max)
    End Function

    Public Shared Function ReadInfo(r As BinaryReader) As TdsType
        Dim id As Byte = r.ReadByte()
        Select Case id
            Case IntN, BitN, FltN
                Return New TdsType(id, r.ReadByte())
            Case NVarChar
                Dim t As New TdsType(id, r.ReadUInt16())
                r.ReadBytes(5)
                Return t
            Case VarBinary, Binary
                Return New TdsType(id, r.ReadUInt16())
        End Select
        ' Only the types listed above are read, so a parameter of any other type, such as datetime
        ' or decimal, throws NotSupportedException here, while SQL Server accepts it.
        Throw New NotSupportedException("TDS type 0x" & id.ToString("X2") & " is not supported")
    End Function

    Public Function ReadValue(r As BinaryReader) As Object
        Dim data As Byte()
        If IsFixed Then
            Dim n As Byte = r.ReadByte()
            If n = 0 Then Return DBNull.Value
            data = r.ReadBytes(n)
            If Id = BitN Then Return data(0) <> 0
            If Id = FltN Then Return If(n = 4, BitConverter.ToSingle(data, 0), BitConverter.ToDouble(data, 0))
            Select Case n
                Case 1 : Return data(0)
                Case 2 : Return BitConverter.ToInt16(data, 0)
                Case 4 : Return BitConverter.ToInt32(data, 0)
                Case Else : Return BitConverter.ToInt64(data, 0)
            End Select
        ElseIf MaxLen = Max Then
            If r.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
            Using ms As New MemoryStream
                Dim chunk As UInteger = r.ReadUInt32()
                While chunk > 0
                    ms.Write(r.ReadBytes(CInt(chunk)))
                    chunk = r.ReadUInt32()
                End While
                data = ms.ToArray()
            End Using
        Else
            Dim n As UShort = r.ReadUInt16()
            If n = Max Then Return DBNull.Value
            data = r.ReadBytes(n)
        End If
        Return If(Id = NVarChar, CObj(Encoding.Unicode.GetString(data)), data)
    End Function

    Public Sub WriteInfo(w As BinaryWriter)
        w.Write(Id)
        If IsFixed Then
            w.Write(CByte(MaxLen))
        Else
            w.Write(CUShort(MaxLen))
            If Id = NVarChar Then w.Write(Collation)
        End If
    End Sub

    Public Sub WriteValue(w As BinaryWriter, Value As Object)
        Dim isNull As Boolean = Value Is Nothing OrElse TypeOf Value Is DBNull
        If IsFixed Then
            If isNull Then
                w.Write(CByte(0))
                Return
            End If
            Dim data As Byte()
            If Id = BitN Then
                data = {CByte(If(If(TypeOf Value Is Boolean, CBool(Value), Convert.ToDouble(Value) <> 0), 1, 0))}
            ElseIf Id = FltN Then
                data = If(MaxLen = 4, BitConverter.GetBytes(Convert.ToSingle(Value)), BitConverter.GetBytes(Convert.ToDouble(Value)))
            Else
                data = BitConverter.GetBytes(Convert.ToInt64(Value))
            End If
            w.Write(CByte(MaxLen))
            w.Write(data, 0, MaxLen)
            Return
        End If

        Dim bytes As Byte() = Nothing
        If Not isNull Then
            bytes = TryCast(Value, Byte())
            If Id = NVarChar Then
                bytes = Encoding.Unicode.GetBytes(If(bytes Is Nothing, Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture), Encoding.UTF8.GetString(bytes)))
            ElseIf bytes Is Nothing Then
                bytes = Encoding.UTF8.GetBytes(Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture))
            End If
        End If
        If MaxLen = Max Then
            If bytes Is Nothing Then
                w.Write(ULong.MaxValue)
                Return
            End If
            w.Write(CULng(bytes.Length))
            If bytes.Length > 0 Then
                w.Write(CUInt(bytes.Length))
                w.Write(bytes)
            End If
            w.Write(0UI)
        ElseIf bytes Is Nothing Then
            w.Write(CUShort(Max))
        Else
            w.Write(CUShort(bytes.Length))
            w.Write(bytes)
        End If
    End Sub

End Class
