' Stand-in for Excel, the host program that frmMain reaches through COM, which does not exist
' here. It holds only the types and members that frmMain calls. Each cell value written prints
' one line "ADDRESS = value" on standard output; formatting is taken and prints nothing.

Public Class Application
    Public Property Visible As Boolean
    Public ReadOnly Property Workbooks As New Workbooks

    ' No Excel process runs here, so there is nothing to end.
    Public Sub Quit()
    End Sub
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Workbooks
    Public Function Add() As Workbook
        Return New Workbook
    End Function
End Class

Public Class Workbook
    Private ReadOnly Sheet1 As New Worksheet

    ' A new workbook holds one sheet, "Sheet1".
    Public ReadOnly Property Sheets(Name As String) As Worksheet
        Get
            If Name <> "Sheet1" Then Throw New ArgumentException("No sheet named " & Name)
            Return Sheet1
        End Get
    End Property
End Class

Public Class Worksheet
    Public Function Range(Address As String) As Range
        Return New Range(Address)
    End Function

    Public Function Rows(Address As String) As Range
        Return New Range(Address)
    End Function
End Class

Public Class Range
    Private ReadOnly Address As String

    Public Sub New(Address As String)
        Me.Address = Address
    End Sub

    Public ReadOnly Property Interior As New Interior
    Public ReadOnly Property Font As New Font
    Public Property NumberFormat As String
    Public Property HorizontalAlignment As Constants

    Public ReadOnly Property Borders(Index As XlBordersIndex) As Border
        Get
            Return New Border
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return Me
        End Get
    End Property

    Public Sub AutoFit()
    End Sub

    Public WriteOnly Property Value As Object
        Set(Value As Object)
            Console.WriteLine(Address & " = " & Value)
        End Set
    End Property

    ' Moves a single-cell address such as "A3" by rows and columns: "A3" offset (11, 1) is "B14".
    Public Function Offset(RowOffset As Integer, ColumnOffset As Integer) As Range
        Dim Letters = Address.TrimEnd("0123456789".ToCharArray())
        Dim Column = 0
        For Each Letter In Letters.ToUpper()
            Column = Column * 26 + Asc(Letter) - Asc("A") + 1
        Next
        Column += ColumnOffset
        Dim Name = ""
        Do While Column > 0
            Name = Chr(Asc("A") + (Column - 1) Mod 26) & Name
            Column = (Column - 1) \ 26
        Loop
        Return New Range(Name & (CInt(Address.Substring(Letters.Length)) + RowOffset))
    End Function
End Class

Public Class Interior
    Public Property ColorIndex As Integer
End Class

Public Class Font
    Public Property ColorIndex As Integer
    Public Property Size As Double
    Public Property Name As String
    Public Property Bold As Boolean
End Class

Public Class Border
    Public Property LineStyle As XlLineStyle
    Public Property ColorIndex As Integer
    Public Property TintAndShade As Double
    Public Property Weight As XlBorderWeight
End Class

Public Enum XlBordersIndex
    xlEdgeLeft = 7
    xlEdgeTop = 8
    xlEdgeBottom = 9
    xlEdgeRight = 10
    xlInsideVertical = 11
    xlInsideHorizontal = 12
End Enum

Public Enum XlLineStyle
    xlContinuous = 1
End Enum

Public Enum XlBorderWeight
    xlThin = 2
End Enum

Public Enum Constants
    xlRight = -4152
End Enum
