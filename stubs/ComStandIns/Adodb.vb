' Stand-in for ADODB (Microsoft ActiveX Data Objects): not the real product. A Recordset that holds
' the fields appended to it and the rows added to it, with the members 001_BzCommon and the report
' engine stand-in use.
Namespace ADODB
    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adBoolean = 11
        adVariant = 12
        adTinyInt = 16
        adUnsignedTinyInt = 17
        adUnsignedSmallInt = 18
        adUnsignedInt = 19
        adBigInt = 20
        adUnsignedBigInt = 21
        adGUID = 72
        adChar = 129
        adDBTimeStamp = 135
        adVarChar = 200
        adVarBinary = 204
    End Enum

    Public Enum FieldAttributeEnum
        adFldUnspecified = -1
        adFldIsNullable = 32
    End Enum

    Public Class Field
        Private ReadOnly rs As Recordset
        Private ReadOnly index As Integer
        Public ReadOnly Name As String
        Public ReadOnly Type As DataTypeEnum
        Public ReadOnly DefinedSize As Integer
        Public ReadOnly Attributes As FieldAttributeEnum

        Friend Sub New(rs As Recordset, index As Integer, name As String, type As DataTypeEnum, size As Integer, attrib As FieldAttributeEnum)
            Me.rs = rs : Me.index = index : Me.Name = name : Me.Type = type : DefinedSize = size : Attributes = attrib
        End Sub

        ''' <summary>This field's value in the current row.</summary>
        Public Property Value As Object
            Get
                Return rs.CurrentRow(index)
            End Get
            Set(v As Object)
                rs.CurrentRow(index) = v
            End Set
        End Property
    End Class

    Public Class Fields
        Private ReadOnly rs As Recordset
        Private ReadOnly list As New List(Of Field)

        Friend Sub New(rs As Recordset)
            Me.rs = rs
        End Sub

        Public Sub Append(Name As String, Type As DataTypeEnum, Optional DefinedSize As Integer = 0,
                          Optional Attrib As FieldAttributeEnum = FieldAttributeEnum.adFldUnspecified)
            list.Add(New Field(rs, list.Count, Name, Type, DefinedSize, Attrib))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>A field by position or by name.</summary>
        Default Public ReadOnly Property Item(index As Object) As Field
            Get
                ' A name that matches no field gives Nothing in this stub, unlike ADO, which
                ' raises an error.
                If TypeOf index Is String Then Return list.Find(Function(f) String.Equals(f.Name, index, StringComparison.OrdinalIgnoreCase))
                Return list(CInt(index))
            End Get
        End Property
    End Class

    Public Class Recordset
        Public ReadOnly Fields As Fields
        Private ReadOnly rows As New List(Of Object())
        Private pos As Integer

        Public Sub New()
            Fields = New Fields(Me)
        End Sub

        Public Sub Open()
            ' Open here takes no source, connection or options, unlike ADO's Open, and only moves
            ' to the first row.
            pos = 0
        End Sub

        ''' <summary>Adds a row of NULLs and makes it the current row.</summary>
        Public Sub AddNew()
            Dim r(Fields.Count - 1) As Object
            For i As Integer = 0 To r.Length - 1
                r(i) = DBNull.Value
            Next
            rows.Add(r)
            pos = rows.Count - 1
        End Sub

        Public ReadOnly Property RecordCount As Integer
            Get
                Return rows.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return pos >= rows.Count
            End Get
        End Property

        Public Sub MoveFirst()
            pos = 0
        End Sub

        Public Sub MoveNext()
            ' Moving on when EOF is already True raises no error in this stub, unlike ADO, which
            ' does.
            pos += 1
        End Sub

        Friend Function CurrentRow() As Object()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return rows(pos)
        End Function
    End Class
End Namespace
