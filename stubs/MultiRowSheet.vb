' Stand-in for GrapeCity ElTabelle's MultiRowSheet, a commercial control that no registry serves:
' records of several rows laid out by a template, drawn as a grid that scrolls, with the members
' SK5011 calls.
Namespace GrapeCity.Win.ElTabelle
    ''' <summary>
    ''' A template in text form, parts split by ";": columns=N, widths=W0,W1,... (the last one
    ''' repeats), name=column,row of the 名称 cell, then one row=caption|format a row of a record.
    ''' </summary>
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Public ReadOnly Text As String

        Public Sub New(ByVal strText As String)
            Text = strText
        End Sub
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
            Return New TemplateData(value)
        End Function
    End Class

    Public Class Template
        Public ColumnCount As Integer
        Public Widths() As Integer = {80}
        Public NameColumn As Integer
        Public NameRow As Integer
        Public Captions As New List(Of String)
        Public Formats As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal udtData As TemplateData)
            For Each strPart As String In udtData.Text.Split(";"c)
                Dim strValue() As String = strPart.Substring(strPart.IndexOf("=") + 1).Split("|"c)
                Select Case strPart.Substring(0, strPart.IndexOf("=")).Trim
                    Case "columns" : ColumnCount = CInt(strValue(0))
                    Case "widths" : Widths = Array.ConvertAll(strValue(0).Split(","c), Function(s) CInt(s))
                    Case "name"
                        NameColumn = CInt(strValue(0).Split(","c)(0))
                        NameRow = CInt(strValue(0).Split(","c)(1))
                    Case "row"
                        Captions.Add(strValue(0))
                        Formats.Add(strValue(1))
                End Select
            Next
        End Sub

        Public ReadOnly Property Cells As TemplateCells
            Get
                Return New TemplateCells(Me)
            End Get
        End Property

        Public Function Width(ByVal intColumn As Integer) As Integer
            Return Widths(Math.Min(intColumn, Widths.Length - 1))
        End Function

        Public Function Clone() As Object
            Dim tmp As Template = MemberwiseClone()
            tmp.Captions = New List(Of String)(Captions)
            tmp.Formats = New List(Of String)(Formats)
            Return tmp
        End Function
    End Class

    Public Class TemplateCells
        Private ReadOnly mtmp As Template

        Public Sub New(ByVal tmp As Template)
            mtmp = tmp
        End Sub

        ''' <summary>Removes intCount columns from intIndex on, at most the columns there are.</summary>
        Public Sub RemoveColumn(ByVal intIndex As Integer, ByVal intCount As Integer, ByVal blnShift As Boolean)
            mtmp.ColumnCount -= Math.Max(0, Math.Min(intCount, mtmp.ColumnCount - intIndex))
        End Sub
    End Class

    Public Class Cell
        Private mstrText As String = ""
        Private mobjValue As Object
        Public Format As String = ""

        Public Property Text As String
            Get
                If mobjValue IsNot Nothing AndAlso IsNumeric(mobjValue) Then Return Strings.Format(CDec(mobjValue), Format)
                Return If(mobjValue Is Nothing, mstrText, mobjValue.ToString)
            End Get
            Set(ByVal value As String)
                mstrText = value
                mobjValue = Nothing
            End Set
        End Property

        Public Property Value As Object
            Get
                Return If(mobjValue, mstrText)
            End Get
            Set(ByVal value As Object)
                mobjValue = value
            End Set
        End Property
    End Class

    ''' <summary>One record: cells by (column, row) and the row heights.</summary>
    Public Class MRow
        Private ReadOnly msht As MultiRowSheet
        Private ReadOnly mdicCells As New Dictionary(Of Point, Cell)
        Public ReadOnly Heights As New Dictionary(Of Integer, Integer)

        Public Sub New(ByVal sht As MultiRowSheet)
            msht = sht
        End Sub

        Default Public ReadOnly Property Item(ByVal intColumn As Integer, ByVal intRow As Integer) As Cell
            Get
                Dim pnt As New Point(intColumn, intRow)
                If Not mdicCells.ContainsKey(pnt) Then
                    mdicCells(pnt) = New Cell With {.Format = msht.Template.Formats(intRow)}
                End If
                Return mdicCells(pnt)
            End Get
        End Property

        Public Function Has(ByVal intColumn As Integer, ByVal intRow As Integer) As Boolean
            Return mdicCells.ContainsKey(New Point(intColumn, intRow))
        End Function

        Public Sub SetRowHeight(ByVal intRow As Integer, ByVal intHeight As Integer)
            Heights(intRow) = intHeight
        End Sub

        Public Function RowHeight(ByVal intRow As Integer) As Integer
            Return If(Heights.ContainsKey(intRow), Heights(intRow), 20)
        End Function
    End Class

    Public Class RowHeaderSettings
        Public MaxMHeaders As Integer
    End Class

    Public Class RowFooterSettings
        Public MaxMFooters As Integer
    End Class

    Public Class MultiRowSheet
        Inherits ScrollableControl
        Implements ISupportInitialize

        Private mtmp As New Template
        Private ReadOnly mlstRows As New List(Of MRow)
        Private mblnRedraw As Boolean = True
        Public ReadOnly RowHeaders As New RowHeaderSettings
        Public ReadOnly RowFooters As New RowFooterSettings

        Public Sub New()
            AutoScroll = True
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public WriteOnly Property Data As TemplateData
            Set(ByVal value As TemplateData)
                Template = New Template(value)
            End Set
        End Property

        Public Property Template As Template
            Get
                Return mtmp
            End Get
            Set(ByVal value As Template)
                mtmp = value
                Relayout()
            End Set
        End Property

        Public Property MaxMRows As Integer
            Get
                Return mlstRows.Count
            End Get
            Set(ByVal value As Integer)
                If value < mlstRows.Count Then mlstRows.RemoveRange(value, mlstRows.Count - value)
                Do While mlstRows.Count < value
                    mlstRows.Add(New MRow(Me))
                Loop
                Relayout()
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(ByVal value As Boolean)
                mblnRedraw = value
                Relayout()
            End Set
        End Property

        Public ReadOnly Property MRows(ByVal intIndex As Integer) As MRow
            Get
                Return mlstRows(intIndex)
            End Get
        End Property

        Public Function GetMRow(ByVal intIndex As Integer) As MRow
            Return mlstRows(intIndex)
        End Function

        ''' <summary>The template's 名称 cell of record intIndex.</summary>
        Default Public ReadOnly Property Item(ByVal intIndex As Integer, ByVal strName As String) As Cell
            Get
                Return mlstRows(intIndex)(mtmp.NameColumn, mtmp.NameRow)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub Relayout()
            If Not mblnRedraw Then Return
            Dim intW As Integer = 0
            Dim intH As Integer = 0
            For intC As Integer = 0 To mtmp.ColumnCount - 1
                intW += mtmp.Width(intC)
            Next
            For Each mrw As MRow In mlstRows
                For intR As Integer = 0 To mtmp.Captions.Count - 1
                    intH += mrw.RowHeight(intR)
                Next
            Next
            AutoScrollMinSize = New Size(intW, intH)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not mblnRedraw Then Return
            Dim intY As Integer = AutoScrollPosition.Y
            For Each mrw As MRow In mlstRows
                For intR As Integer = 0 To mtmp.Captions.Count - 1
                    Dim intH As Integer = mrw.RowHeight(intR)
                    If intH = 0 Then Continue For
                    Dim intX As Integer = AutoScrollPosition.X
                    For intC As Integer = 0 To mtmp.ColumnCount - 1
                        Dim rct As New Rectangle(intX, intY, mtmp.Width(intC), intH)
                        Dim strText As String = If(mrw.Has(intC, intR), mrw(intC, intR).Text, If(intC = 1, mtmp.Captions(intR), ""))
                        Dim fmt As TextFormatFlags = TextFormatFlags.VerticalCenter Or
                            If(mrw.Has(intC, intR) AndAlso IsNumeric(mrw(intC, intR).Value), TextFormatFlags.Right, TextFormatFlags.Left)
                        If intR = 0 Then e.Graphics.FillRectangle(Brushes.LightSteelBlue, rct)
                        e.Graphics.DrawRectangle(Pens.Gray, rct)
                        TextRenderer.DrawText(e.Graphics, strText, Font, rct, Color.Black, fmt)
                        intX += mtmp.Width(intC)
                    Next
                    intY += intH
                Next
            Next
        End Sub
    End Class
End Namespace
