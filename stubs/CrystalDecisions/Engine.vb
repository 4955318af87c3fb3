' Plain stand-in for the Crystal Reports engine, a renderer that can't be had here: the types and
' members the suite names, with no layout and no data read. A template (.rpt) is a small UTF-8
' text file, one part a line, "#" starting a comment:
'   table NAME                  a database table, logged on with Table.ApplyLogOnInfo
'   section NAME [HEIGHT]       a section (Section1, Section2, ...), its height in twips
'   field NAME                  a field object (FieldObject, takes ApplyFont)
'   text NAME [TEXT]            a text object (TextObject) and its text
'   parameter NAME              a parameter field, given its values with ApplyCurrentValues
'   subreport NAME ... end      a subreport: the lines up to "end" are its parts
' Load reads it; an unknown table, object, section, parameter or subreport name fails with
' "Invalid index." as the engine does. PrintToPrinter writes what it would print to a print record,
' a text file in the folder the CRYSTAL_PRINTS environment variable names (else "prints" beside
' the program): the printer, copies, page range and margins, then each table's logon, each
' section's height, each object's font and text, each parameter's values and each subreport.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>A report's parts of one kind, found by index or by name (any case).</summary>
    Public Class ReportParts(Of T)
        Inherits ObjectModel.KeyedCollection(Of String, T)

        Private ReadOnly partName As Func(Of T, String)

        Friend Sub New(partName As Func(Of T, String))
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            Me.partName = partName
        End Sub

        Protected Overrides Function GetKeyForItem(item As T) As String
            Return partName(item)
        End Function

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                If Not Contains(name) Then Throw New COMException("Invalid index.", &H8002000B)
                Return MyBase.Item(name)
            End Get
        End Property
    End Class

    Public Class Table
        Public ReadOnly Property Name As String
        Private logOn As New ConnectionInfo

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>A copy of the table's logon: it changes the table only through ApplyLogOnInfo.</summary>
        Public ReadOnly Property LogOnInfo As TableLogOnInfo
            Get
                Return New TableLogOnInfo With {.TableName = Name, .ConnectionInfo = Copy(logOn)}
            End Get
        End Property

        Public Sub ApplyLogOnInfo(info As TableLogOnInfo)
            logOn = Copy(info.ConnectionInfo)
        End Sub

        Private Shared Function Copy(c As ConnectionInfo) As ConnectionInfo
            Return New ConnectionInfo With {.ServerName = c.ServerName, .DatabaseName = c.DatabaseName, .UserID = c.UserID, .Password = c.Password}
        End Function

        Friend Function Render() As String
            Return String.Format("table {0} server={1} database={2} user={3} password={4}", Name, logOn.ServerName, logOn.DatabaseName, logOn.UserID, logOn.Password)
        End Function
    End Class

    Public Class Tables
        Inherits ReportParts(Of Table)
        Friend Sub New()
            MyBase.New(Function(t) t.Name)
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Section
        Public Property Name As String
        Public Property Height As Integer
    End Class

    Public Class Sections
        Inherits ReportParts(Of Section)
        Friend Sub New()
            MyBase.New(Function(s) s.Name)
        End Sub
    End Class

    Public MustInherit Class ReportObject
        Public Property Name As String
        Friend MustOverride Function Render() As String
    End Class

    Public Class FieldObject
        Inherits ReportObject
        Public ReadOnly Property Font As Font

        Public Sub ApplyFont(font As Font)
            _Font = font
        End Sub

        Friend Overrides Function Render() As String
            If Font Is Nothing Then Return "field " & Name
            Return String.Format("field {0} font={1} {2} {3}", Name, Font.OriginalFontName, Font.SizeInPoints, Font.Style)
        End Function
    End Class

    Public Class TextObject
        Inherits ReportObject
        Public Property Text As String = ""

        Friend Overrides Function Render() As String
            Return "text " & Name & " " & Text
        End Function
    End Class

    Public Class ReportObjects
        Inherits ReportParts(Of ReportObject)
        Friend Sub New()
            MyBase.New(Function(o) o.Name)
        End Sub
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property ReportObjects As New ReportObjects
        Public ReadOnly Property Sections As New Sections
    End Class

    Public Class ParameterFieldDefinition
        Public Property Name As String
        Public ReadOnly Property CurrentValues As New ParameterValues

        Public Sub ApplyCurrentValues(values As ParameterValues)
            CurrentValues.Clear()
            CurrentValues.AddRange(values)
        End Sub
    End Class

    Public Class ParameterFieldDefinitions
        Inherits ReportParts(Of ParameterFieldDefinition)
        Friend Sub New()
            MyBase.New(Function(p) p.Name)
        End Sub
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New ParameterFieldDefinitions
    End Class

    Public Class Subreports
        Inherits ReportParts(Of ReportDocument)
        Friend Sub New()
            MyBase.New(Function(r) r.Name)
        End Sub
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Public ReadOnly Property PageMargins As PageMargins

        Public Sub ApplyPageMargins(margins As PageMargins)
            _PageMargins = margins
        End Sub
    End Class

    ''' <summary>A report loaded from a template file (see the top of this file).</summary>
    Public Class ReportDocument
        Inherits Component

        Private Shared printCount As Integer
        Private _database As New Database
        Private _definition As New ReportDefinition
        Private _data As New DataDefinition
        Private _subreports As New Subreports
        Private ReadOnly _options As New PrintOptions

        Public Property Name As String = ""
        Public Property FileName As String

        Public Overridable Sub Load(filename As String)
            Using reader As New StreamReader(filename)
                Parse(reader)
            End Using
            Me.FileName = filename
        End Sub

        Private Sub Parse(reader As TextReader)
            _database = New Database : _definition = New ReportDefinition : _data = New DataDefinition : _subreports = New Subreports
            Dim target As ReportDocument = Me
            Dim line As String = reader.ReadLine()
            Do While line IsNot Nothing
                Dim words = line.Trim().Split(New Char() {" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
                Dim name = If(words.Length > 1, words(1), "")
                Dim rest = If(words.Length > 2, words(2), "")
                Select Case If(words.Length = 0, "#", words(0).ToLowerInvariant())
                    Case "table" : target._database.Tables.Add(New Table(name))
                    Case "section" : target._definition.Sections.Add(New Section With {.Name = name, .Height = If(rest = "", 0, CInt(rest))})
                    Case "field" : target._definition.ReportObjects.Add(New FieldObject With {.Name = name})
                    Case "text" : target._definition.ReportObjects.Add(New TextObject With {.Name = name, .Text = rest})
                    Case "parameter" : target._data.ParameterFields.Add(New ParameterFieldDefinition With {.Name = name})
                    Case "subreport"
                        target = New ReportDocument With {.Name = name, .FileName = ""}
                        _subreports.Add(target)
                    Case "end" : target = Me
                    Case Else
                        If Not words(0).StartsWith("#") Then Throw New InvalidDataException("Load report failed: not a template line: " & line)
                End Select
                line = reader.ReadLine()
            Loop
        End Sub

        ''' <summary>A typed report (ReportClass) reads its template from its assembly's resources at first use.</summary>
        Private Sub EnsureLoaded()
            Dim typed = TryCast(Me, ReportClass)
            If typed Is Nothing OrElse FileName IsNot Nothing Then Return
            Dim asm = typed.GetType().Assembly
            Dim resource = asm.GetManifestResourceNames().First(Function(n) n.Equals(typed.ResourceName, StringComparison.OrdinalIgnoreCase) OrElse n.EndsWith("." & typed.ResourceName, StringComparison.OrdinalIgnoreCase))
            Using reader As New StreamReader(asm.GetManifestResourceStream(resource))
                Parse(reader)
            End Using
            FileName = typed.ResourceName
        End Sub

        Public ReadOnly Property Database As Database
            Get
                EnsureLoaded()
                Return _database
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                EnsureLoaded()
                Return _definition
            End Get
        End Property

        Public ReadOnly Property DataDefinition As DataDefinition
            Get
                EnsureLoaded()
                Return _data
            End Get
        End Property

        Public ReadOnly Property Subreports As Subreports
            Get
                EnsureLoaded()
                Return _subreports
            End Get
        End Property

        Public ReadOnly Property PrintOptions As PrintOptions
            Get
                Return _options
            End Get
        End Property

        ''' <summary>The report's parts as lines, subreports indented by two spaces.</summary>
        Public Function Render(indent As String) As List(Of String)
            EnsureLoaded()
            Dim lines As New List(Of String)
            lines.AddRange(_database.Tables.Select(Function(t) t.Render()))
            lines.AddRange(_definition.Sections.Select(Function(s) "section " & s.Name & " height=" & s.Height))
            lines.AddRange(_definition.ReportObjects.Select(Function(o) o.Render()))
            lines.AddRange(_data.ParameterFields.Select(Function(p) "parameter " & p.Name & " = " & String.Join(", ", p.CurrentValues.Select(Function(v) v.Value))))
            For Each subreport In _subreports
                lines.Add("subreport " & subreport.Name)
                lines.AddRange(subreport.Render("  "))
                lines.Add("end")
            Next
            Return lines.Select(Function(l) indent & l).ToList()
        End Function

        ''' <summary>Writes the print record (see the top of this file).</summary>
        Public Sub PrintToPrinter(nCopies As Integer, collated As Boolean, startPageN As Integer, endPageN As Integer)
            Dim folder = Environment.GetEnvironmentVariable("CRYSTAL_PRINTS")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "prints")
            Directory.CreateDirectory(folder)
            Dim m = _options.PageMargins
            Dim lines As New List(Of String) From {
                "report " & FileName,
                "printer " & _options.PrinterName,
                String.Format("copies {0} collated {1} pages {2}-{3}", nCopies, collated, startPageN, endPageN),
                String.Format("margins top={0} left={1} bottom={2} right={3}", m.topMargin, m.leftMargin, m.bottomMargin, m.rightMargin)}
            lines.AddRange(Render(""))
            printCount += 1
            Dim record = String.Format("{0}-{1:yyyyMMdd-HHmmss-fff}-{2}.txt", Path.GetFileNameWithoutExtension(FileName), DateTime.Now, printCount)
            File.WriteAllLines(Path.Combine(folder, record), lines)
        End Sub
    End Class

    ''' <summary>A typed report: its template is the resource ResourceName of the derived class's assembly.</summary>
    Public Class ReportClass
        Inherits ReportDocument
        Public Overridable Property ResourceName As String
    End Class
End Namespace
