''' <summary>
''' Two classes give the same keyed view of a macro table: a row index picks a key, the default
''' KeyName property reads or writes that row's KeyName column, and Macro reads or writes its
''' KeyMacro column. MacrosMDB fills its table once from the macros table of a Jet database file and
''' has no way to write changes back; MacrosXML loads the first table of Macros.xml in a folder and
''' keeps edits in memory until Save.
''' </summary>
Public Class MacrosMDB

    Private macro_cn As OleDb.OleDbConnection
    Private macro_da As OleDb.OleDbDataAdapter
    Private macro_dt As DataTable
    Private macro_dr As DataRow

    ' Must be in constructor
    Sub New(ByVal dbFullPath As String)

        macro_cn = New OleDb.OleDbConnection
        macro_cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" _
            & "Data Source=" & dbFullPath & _
            ";Persist Security Info=True"

        macro_da = New OleDb.OleDbDataAdapter("Select * From macros", macro_cn)

        macro_dt = New DataTable
        ' Fill opens the closed connection, reads every row and closes it again, so no connection
        ' stays open after construction.
        macro_da.Fill(macro_dt)

    End Sub

    Default Public Property KeyName(ByVal keyNumber As Int32) As String
        Get
            ' ToString turns a DBNull cell into an empty string, while an index past the last row
            ' throws.
            Return macro_dt.Rows(keyNumber)("KeyName").ToString
        End Get
        Set(ByVal value As String)
            macro_dt.Rows(keyNumber)("KeyName") = value
        End Set
    End Property

    Public Property Macro(ByVal keyNumber As Int32) As String
        Get
            Return macro_dt.Rows(keyNumber)("KeyMacro").ToString
        End Get
        Set(ByVal value As String)
            macro_dt.Rows(keyNumber)("KeyMacro") = value
        End Set
    End Property

End Class

Public Class MacrosXML

    Private macros_XMLPath As String
    Private macros_ds As DataSet
    Private macros_dt As DataTable
    Private macros_dr As DataRow

    Default Public Property KeyName(ByVal keyNumber As Int32) As String
        Get
            Return macros_dt.Rows(keyNumber)("KeyName").ToString
        End Get
        Set(ByVal value As String)
            macros_dt.Rows(keyNumber)("KeyName") = value
        End Set
    End Property

    Public Property Macro(ByVal keyNumber As Int32) As String
        Get
            Return macros_dt.Rows(keyNumber)("KeyMacro").ToString
        End Get
        Set(ByVal value As String)
            macros_dt.Rows(keyNumber)("KeyMacro") = value
        End Set
    End Property


    Public Sub Save()
        ' Writing the schema along with the data keeps the column definitions for the next ReadXml
        ' of this file.
        macros_ds.WriteXml(macros_XMLPath, XmlWriteMode.WriteSchema)
    End Sub

    Sub New(ByVal xmlPath As String)
        ' A folder "D:\x" gives "D:\x\Macros.xml"; the file must already exist, because ReadXml
        ' throws otherwise.
        macros_XMLPath = xmlPath & "\Macros.xml"
        macros_ds = New DataSet
        macros_dt = New DataTable
        macros_ds.ReadXml(macros_XMLPath)
        macros_dt = macros_ds.Tables(0)

    End Sub
End Class
