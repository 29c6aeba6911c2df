Imports System.Drawing.Font
Imports System.Drawing


Public Class talleVexItem
  ' Class to give general details of a list view item.
  ' Mainly a wrapper class to enable more general addon classes to
  ' different controls who might want to reverence this.

  Private NewItem As System.Windows.Forms.ListViewItem


  Public Sub New(ByVal Text As String)

    NewItem = New System.Windows.Forms.ListViewItem

    NewItem.Text = Text

  End Sub

  ''' <summary>
  ''' Appends in call order; the row text is sub item 0, so the first call fills column two.
  ''' </summary>
  Public Sub SubItem(ByVal Text As String)

    NewItem.SubItems.Add(Text)

  End Sub

  ''' <summary>
  ''' Returns the wrapped item itself, so later SubItem calls still reach a row already listed.
  ''' </summary>
  Public Function ControlRef() As Windows.Forms.ListViewItem
    Return NewItem
  End Function

End Class

Public Class ColumnType
  ''' <summary>
  ''' Instance fields, not constants: each instance can change its own values.
  ''' </summary>
  Public [Int] As String = "int"
  Public [BigInt] As String = "bigint"
  Public [Numeric] As String = "numeric"
  Public [SmallInt] As String = "smallint"
  Public [TinyInt] As String = "tinyInt"
  Public [Bit] As String = "bit"
  Public [Real] As String = "real"
  Public [Float] As String = "float"
  Public [Money] As String = "money"
  Public [cDateTime] As String = "datetime"
  Public [NText] As String = "ntext"
  Public [Image] As String = "image"
  Public [UniqueIdentifier] As String = "uniqueidentifier"
  Public [Filesize] As String = "filesize"

  ' These return a string which specify the type.
  ' In parentheses the must accompany a number which specify the size of
  ' the field

  Public Function NChar(Optional ByVal [int] As Integer = 1)
    ' Size is joined in unchecked: NChar(10) gives "nchar(10)"; zero or negative values pass
    ' through.
    Return "nchar(" & [int] & ")"
  End Function

  Public Function NVarChar(Optional ByVal [int] As Integer = 1)
    Return "nvarchar(" & [int] & ")"
  End Function

  Public Function Binary(Optional ByVal [int] As Integer = 1)
    Return "binary(" & [int] & ")"
  End Function

  Public Function VarBinary(Optional ByVal [int] As Integer = 1)
    Return "varbinary(" & [int] & ")"
  End Function

End Class
