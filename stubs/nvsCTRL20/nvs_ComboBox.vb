' Small working replacement for the maker's nvs_ComboBox control: a drop-down list that, when
' Bound, loads its rows from SQL Server. Members the designer only sets are plain properties.
Public Class nvs_ComboBox
    Inherits UserControl

    Private ReadOnly List As New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly Ids As New List(Of Long)

    Public Sub New()
        Controls.Add(List)
    End Sub

    Public Property Bound As Boolean
    Public Property Columns As Short
    Public Property DropWidth As Integer
    Public Property FirstfromListSelected As Boolean
    Public Property IndexPicture As Short
    Public Property ItemSelected As Object
    Public Property Key As String
    Public Property MaxDate As Date
    Public Property MinDate As Date
    Public Property sBoundGroupBy As String
    Public Property sBoundId As String
    Public Property sBoundText As String
    Public Property sBoundWhere As String
    Public Property Table_Bound As String
    Public Property TabSelectColor As System.Drawing.Color
    Public Property ValueDate As Date
    Public Property ViewType As Short
    Public Property sSQLConexiune As String

    ' The chosen row's id; 0 while none is chosen.
    Public Property Value As Long
        Get
            Return If(List.SelectedIndex < 0, 0, Ids(List.SelectedIndex))
        End Get
        Set(ByVal value As Long)
            List.SelectedIndex = Ids.IndexOf(value)
        End Set
    End Property

    Public Sub INIT_CONTROLS()
        If Not Bound Then Return
        Dim sql = "SELECT " & sBoundId & ", " & sBoundText & " FROM " & Table_Bound
        If Not String.IsNullOrEmpty(sBoundWhere) Then sql &= " WHERE " & sBoundWhere
        If Not String.IsNullOrEmpty(sBoundGroupBy) Then sql &= " GROUP BY " & sBoundGroupBy
        Dim rows As New DataTable
        Using adapter As New SqlDataAdapter(sql, sSQLConexiune)
            adapter.Fill(rows)
        End Using
        List.Items.Clear()
        Ids.Clear()
        For Each row As DataRow In rows.Rows
            Ids.Add(CLng(row(0)))
            List.Items.Add(String.Join(" - ", row.ItemArray.Skip(1)))
        Next
        List.SelectedIndex = If(FirstfromListSelected AndAlso Ids.Count > 0, 0, -1)
    End Sub
End Class
