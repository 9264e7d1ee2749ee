' Declares value-type records, grouped as nested structures inside Buffers, Records, Catalog,
' Matrix, Codes and Tables, that hold text, whole numbers, Single and Double measures, timestamps
' and arrays of other records. A fresh variable of any of these structures starts with every
' number zero, every string Nothing and every array Nothing. Where a structure has an Allocate or
' Initialize method, a caller must run it before indexing that structure's arrays. Some of those
' methods size arrays from fixed upper bounds and others from ProjectState.bse, bsf and bsg, read
' at the moment of the call. Codes adds named integer constants and Matrix adds two enums; no
' member here calls another, so the records only link to each other by containing one another.
Namespace App.Resources

''' <summary>
''' Groups structures whose array sizes come from ProjectState.bse, bsf and bsg, plus a few flat
''' records. Because those values are read only when Allocate runs, arrays made earlier keep their
''' old length if the ProjectState values change later, so a caller that depends on the new sizes
''' must call Allocate again.
''' </summary>
Public Class Buffers

    ''' <summary>
    ''' A flat record of integer fields, one Long timestamp and a label. A new Snapshot already has
    ''' all of its numbers at zero, so Reset differs from a default value mainly in the label it
    ''' leaves behind.
    ''' </summary>
    Public Structure Snapshot
        Public Label As String
        Public Flags As Integer
        Public Width As Integer
        Public Height As Integer
        Public Depth As Integer
        Public Offset As Integer
        Public Stride As Integer
        Public Padding As Integer
        Public Timestamp As Long
        Public Kind As Integer

        ''' <summary>
        ''' Returns every field to zero and the label to a zero-length string rather than Nothing.
        ''' Because Snapshot is a structure, calling Reset on a copy (for example the result of a
        ''' function or property) changes only that copy. Call it on the variable or array element
        ''' itself.
        ''' </summary>
        Public Sub Reset()
            Me.Label = ""
            Me.Flags = 0
            Me.Width = 0
            Me.Height = 0
            Me.Depth = 0
            Me.Offset = 0
            Me.Stride = 0
            Me.Padding = 0
            Me.Timestamp = 0
            Me.Kind = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Three integer arrays whose upper bounds follow ProjectState.bse, bsf and bsg one for one.
    ''' Until Allocate runs, all three are Nothing and any index throws.
    ''' </summary>
    Public Structure IndexTable
        Public Primary() As Integer
        Public Secondary() As Integer
        Public Tertiary() As Integer

        ''' <summary>
        ''' VB array creation takes the upper bound, not the length. For example, if
        ''' ProjectState.bse is 10, Primary gets 11 slots, indexed 0 to 10, all zero. An upper bound
        ''' of -1 yields an empty array. Copying an IndexTable copies the array references, so two
        ''' copies share and see each other's element writes.
        ''' </summary>
        Public Sub Allocate()
            Me.Primary = New Integer(ProjectState.bse) {}
            Me.Secondary = New Integer(ProjectState.bsf) {}
            Me.Tertiary = New Integer(ProjectState.bsg) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Same three-array shape as IndexTable but of Double. Each array has one more slot than its
    ''' IndexTable counterpart, so loops written for one table must not reuse the other's bounds.
    ''' </summary>
    Public Structure WeightTable
        Public Primary() As Double
        Public Secondary() As Double
        Public Tertiary() As Double

        ''' <summary>
        ''' Upper bounds are the ProjectState values plus one. For example, bse of 10 gives Primary
        ''' 12 slots, indexed 0 to 11. Index 11 is valid here but would be out of range in
        ''' IndexTable.Primary.
        ''' </summary>
        Public Sub Allocate()
            Me.Primary = New Double(ProjectState.bse + 1) {}
            Me.Secondary = New Double(ProjectState.bsf + 1) {}
            Me.Tertiary = New Double(ProjectState.bsg + 1) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Holds a single Char and three Single components. Its fields stay at their defaults of a null
    ''' Char and 0.0 until a caller assigns them.
    ''' </summary>
    Public Structure ColorSample
        Public Channel As Char
        Public Red As Single
        Public Green As Single
        Public Blue As Single

        Public Sub Reset()
        End Sub
    End Structure

    ''' <summary>
    ''' A flat set of Single values, including paired Min and Max bounds on four axes. No member
    ''' checks that a Min value is at most its Max, so any ordering rule is left to the code that
    ''' fills the structure.
    ''' </summary>
    Public Structure Transform
        Public Scale As Single
        Public Rotation As Single
        Public OffsetX As Single
        Public OffsetY As Single
        Public OffsetZ As Single
        Public Skew As Single
        Public Pitch As Single
        Public Yaw As Single
        Public Roll As Single
        Public Depth As Single
        Public MinX As Single
        Public MaxX As Single
        Public MinY As Single
        Public MaxY As Single
        Public MinZ As Single
        Public MaxZ As Single
        Public MinW As Single
        Public MaxW As Single

        Public Sub Reset()
        End Sub
    End Structure

    ''' <summary>
    ''' Four string arrays plus a title and an integer version. The arrays are separate, so no index
    ''' ties a Keys entry to the Values entry at the same position unless callers keep them in step.
    ''' </summary>
    Public Structure NameTable
        Public Keys() As String
        Public Values() As String
        Public Aliases() As String
        Public Tags() As String
        Public Title As String
        Public Version As Integer

        ''' <summary>
        ''' Each array's upper bound is its ProjectState value plus one, and every slot starts as
        ''' Nothing. Aliases and Tags both follow bsg, so they always match in length, while Keys
        ''' and Values follow bse and bsf and can differ from them and from each other.
        ''' </summary>
        Public Sub Allocate()
            Me.Keys = New String(ProjectState.bse + 1) {}
            Me.Values = New String(ProjectState.bsf + 1) {}
            Me.Aliases = New String(ProjectState.bsg + 1) {}
            Me.Tags = New String(ProjectState.bsg + 1) {}
        End Sub
    End Structure

End Class

''' <summary>
''' Nested record types, most of them flat, several with Initialize methods that give their arrays
''' fixed upper bounds. Arrays of nested structures hold those structures inline, so after
''' Initialize each slot already exists with default fields and needs no New.
''' </summary>
Public Class Records

    ''' <summary>
    ''' A row-count field, a label array and a two-dimensional integer grid. The first grid
    ''' dimension is sized from Rows and the second from ProjectState.bsg.
    ''' </summary>
    Public Structure Grid
        Public Rows As Integer
        Public Labels() As String
        Public Cells(,) As Integer

        ''' <summary>
        ''' Resets the grid to a single row. After the call, Labels has one slot (index 0) and Cells
        ''' has 1 by (bsg + 2) slots. For example, bsg of 4 gives Cells(0, 0) through Cells(0, 5).
        ''' Any earlier contents are dropped, because new arrays replace the old references.
        ''' </summary>
        Public Sub Initialize()
            ' Rows is set before the arrays so that both allocations below read it as zero. Moving
            ' this line after them would size them from whatever Rows held before.
            Me.Rows = 0
            Me.Labels = New String(Me.Rows) {}
            ' In a two-dimensional array, ReDim Preserve can change only the last dimension.
            ' Adding rows to Cells while keeping its data therefore needs a new array and an
            ' explicit copy, whereas widening the second dimension can use ReDim Preserve.
            Me.Cells = New Integer(Me.Rows, ProjectState.bsg + 1) {}
        End Sub
    End Structure

    ''' <summary>
    ''' A large flat record of strings and Single values plus four integer arrays. Only the arrays
    ''' need Initialize; every other field is usable straight from its default.
    ''' </summary>
    Public Structure Profile
        Public Name As String
        Public Description As String
        Public Weight As Single
        Public Height As Single
        Public Category As String
        Public Group As String
        Public Code As String
        Public Scores() As Integer
        Public Note As String
        Public Tag As String
        Public Levels() As Integer
        Public Owner As String
        Public Contact As String
        Public Rate As Single
        Public Region As String
        Public Alias1 As String
        Public Ratio As Single
        Public Alias2 As String
        Public Alias3 As String
        Public Counts() As Integer
        Public Factor As Single
        Public Margin As Single
        Public Alias4 As String
        Public Alias5 As String
        Public Ranks() As Integer
        Public Offset As Single
        Public Span As Single
        Public Alias6 As String
        Public Limit As Single
        Public Alias7 As String
        Public Threshold As Single
        Public Alias8 As String
        Public Index As Integer
        Public Alias9 As String
        Public Alias10 As String
        Public Alias11 As String

        ''' <summary>
        ''' Fixed upper bounds: Scores and Levels get 9 slots each (0 to 8) and Counts and Ranks get
        ''' 5 each (0 to 4). Calling it again replaces the arrays and loses their contents.
        ''' </summary>
        Public Sub Initialize()
            Me.Scores = New Integer(8) {}
            Me.Levels = New Integer(8) {}
            Me.Counts = New Integer(4) {}
            Me.Ranks = New Integer(4) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Holds an array of Records.Entry values plus a title, caption and integer size. Nothing in
    ''' this structure keeps Size in step with the length of Entries.
    ''' </summary>
    Public Structure Group
        Public Entries() As Entry
        Public Title As String
        Public Caption As String
        Public Size As Integer

        ''' <summary>
        ''' Upper bound 1 gives Entries two slots, 0 and 1. Each slot is a default Entry, with its
        ''' strings Nothing and its measures zero. Growing the array needs ReDim Preserve on the
        ''' field of the actual variable.
        ''' </summary>
        Public Sub Initialize()
            Me.Entries = New Entry(1) {}
        End Sub
    End Structure

    ''' <summary>
    ''' A long flat record of Single measures, strings, integer counts, a Boolean and six integer
    ''' arrays. Enabled starts as False, so a fresh Record reads as not enabled until it is set.
    ''' </summary>
    Public Structure Record
        Public Name As String
        Public Label As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Measure8 As Single
        Public Text1 As String
        Public Text2 As String
        Public Counts1() As Integer
        Public Text3 As String
        Public Text4 As String
        Public Counts2() As Integer
        Public Text5 As String
        Public Text6 As String
        Public Counts3() As Integer
        Public Text7 As String
        Public Text8 As String
        Public Measure9 As Single
        Public Text9 As String
        Public Text10 As String
        Public Measure10 As Single
        Public Text11 As String
        Public Text12 As String
        Public Measure11 As Single
        Public Count1 As Integer
        Public Text13 As String
        Public Count2 As Integer
        Public Counts4() As Integer
        Public Counts5() As Integer
        Public Counts6() As Integer
        Public Text14 As String
        Public Text15 As String
        Public Text16 As String
        Public Count3 As Integer
        Public Enabled As Boolean
        Public Text17 As String
        Public Text18 As String
        Public Count4 As Integer

        ''' <summary>
        ''' Counts1 through Counts3 get upper bound 8 (9 slots each) and Counts4 through Counts6 get
        ''' upper bound 4 (5 slots each). The other fields are left untouched, so this can run on a
        ''' filled record without clearing its text or measures.
        ''' </summary>
        Public Sub Initialize()
            Me.Counts1 = New Integer(8) {}
            Me.Counts2 = New Integer(8) {}
            Me.Counts3 = New Integer(8) {}
            Me.Counts4 = New Integer(4) {}
            Me.Counts5 = New Integer(4) {}
            Me.Counts6 = New Integer(4) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Strings and Single measures plus two arrays of Stage records. Stage holds no arrays of its
    ''' own, so the Panel's Initialize is the only setup its nested data needs.
    ''' </summary>
    Public Structure Panel
        Public Name As String
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Text3 As String
        Public Text4 As String
        Public Sections() As Stage
        Public Subsections() As Stage
        Public Measure3 As Single
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Text5 As String
        Public Text6 As String
        Public Text7 As String

        ''' <summary>
        ''' Both arrays get upper bound 6, so each has 7 Stage slots (0 to 6) holding default
        ''' values.
        ''' </summary>
        Public Sub Initialize()
            Me.Sections = New Stage(6) {}
            Me.Subsections = New Stage(6) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Embeds four Crate and four Marker values directly, in numbered sets of Primary, Secondary,
    ''' Tertiary and Quaternary. It also has a Single array that needs Initialize.
    ''' </summary>
    Public Structure Sheet
        Public Text1 As String
        Public Measure1 As Single
        Public Text2 As String
        Public Text3 As String
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        ''' <summary>
        ''' Crate and Marker are structures, so these fields live inside the Sheet itself. Assigning
        ''' one Sheet to another copies them rather than sharing them, and they never need
        ''' allocation.
        ''' </summary>
        Public Primary As Crate
        Public Secondary As Crate
        Public Tertiary As Marker
        Public Quaternary As Marker
        Public Primary2 As Crate
        Public Secondary2 As Crate
        Public Tertiary2 As Marker
        Public Quaternary2 As Marker
        Public Primary3 As Crate
        Public Secondary3 As Crate
        Public Tertiary3 As Marker
        Public Quaternary3 As Marker
        Public Primary4 As Crate
        Public Secondary4 As Crate
        Public Tertiary4 As Marker
        Public Quaternary4 As Marker
        Public Values() As Single
        Public Text4 As String
        Public Count As Integer

        ''' <summary>
        ''' Upper bound 9 gives Values 10 slots (0 to 9). Count is a separate field, and nothing
        ''' here ties it to the array's length.
        ''' </summary>
        Public Sub Initialize()
            Me.Values = New Single(9) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Text and count fields plus an array of Badge records. This Badge array is smaller than the
    ''' one in Layer.
    ''' </summary>
    Public Structure Frame
        Public Text1 As String
        Public Count1 As Integer
        Public Measure1 As Single
        Public Text2 As String
        Public Parts() As Badge
        Public Count2 As Integer
        Public Text3 As String
        Public Count3 As Integer
        Public Text4 As String
        Public Count4 As Integer
        Public Text5 As String
        Public Text6 As String
        Public Text7 As String
        Public Count5 As Integer
        Public Text8 As String

        ''' <summary>
        ''' Upper bound 4 gives Parts five Badge slots.
        ''' </summary>
        Public Sub Initialize()
            Me.Parts = New Badge(4) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Like Frame but with fewer scalar fields and a larger Badge array.
    ''' </summary>
    Public Structure Layer
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Text3 As String
        Public Parts() As Badge
        Public Text4 As String
        Public Count1 As Integer
        Public Text5 As String

        ''' <summary>
        ''' Upper bound 12 gives Parts 13 Badge slots (0 to 12).
        ''' </summary>
        Public Sub Initialize()
            Me.Parts = New Badge(12) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Three strings around an array of Pin records.
    ''' </summary>
    Public Structure Bundle
        Public Text1 As String
        Public Text2 As String
        Public Items() As Pin
        Public Text3 As String

        ''' <summary>
        ''' Upper bound 4 gives Items five Pin slots, each with default text and measures.
        ''' </summary>
        Public Sub Initialize()
            Me.Items = New Pin(4) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Four strings, an integer count and a Single array.
    ''' </summary>
    Public Structure Block
        Public Text1 As String
        Public Text2 As String
        Public Values() As Single
        Public Text3 As String
        Public Text4 As String
        Public Count As Integer

        ''' <summary>
        ''' Upper bound 5 gives Values six slots (0 to 5).
        ''' </summary>
        Public Sub Initialize()
            Me.Values = New Single(5) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Scalar fields plus six arrays of different record types (Strip, Beam, Shelf, Join, Tab,
    ''' Line). Each array has its own fixed length, so a loop over one must not use another's bound.
    ''' </summary>
    Public Structure Unit
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Count3 As Integer
        Public Text2 As String
        Public Text3 As String
        Public Fs() As Strip
        Public Fs2() As Beam
        Public Text4 As String
        Public Gs() As Shelf
        Public Gs2() As Join
        Public Text5 As String
        Public Hs() As Tab
        Public Text6 As String
        Public Hs2() As Line
        Public Text7 As String

        ''' <summary>
        ''' Fs and Fs2 get 16 slots each, Gs, Gs2 and Hs2 get 21 each, and Hs gets 37, because each
        ''' upper bound is one less than the slot count. None of the element types holds arrays, so
        ''' nothing further needs setup.
        ''' </summary>
        Public Sub Initialize()
            Me.Fs = New Strip(15) {}
            Me.Fs2 = New Beam(15) {}
            Me.Gs = New Shelf(20) {}
            Me.Gs2 = New Join(20) {}
            Me.Hs = New Tab(36) {}
            Me.Hs2 = New Line(20) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Scalar fields plus five arrays of Cell, Edge, Plate, Seal and Knot records, laid out much
    ''' like Unit.
    ''' </summary>
    Public Structure Region
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Text2 As String
        Public Text3 As String
        Public Cells() As Cell
        Public Js() As Edge
        Public Text4 As String
        Public Js2() As Plate
        Public Text5 As String
        Public Ks() As Seal
        Public Text6 As String
        Public Ks2() As Knot
        Public Text7 As String

        ''' <summary>
        ''' Cells and Js get 16 slots each, while Js2, Ks and Ks2 get 21 each. Calling this again
        ''' discards any data already stored in those arrays.
        ''' </summary>
        Public Sub Initialize()
            Me.Cells = New Cell(15) {}
            Me.Js = New Edge(15) {}
            Me.Js2 = New Plate(20) {}
            Me.Ks = New Seal(20) {}
            Me.Ks2 = New Knot(20) {}
        End Sub
    End Structure

    ''' <summary>
    ''' A flat record of strings, integers and Single measures with no arrays, so it is complete
    ''' from its default value and has no setup method.
    ''' </summary>
    Public Structure Spec
        Public Text1 As String
        Public Count1 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Measure8 As Single
        Public Measure9 As Single
        Public Count2 As Integer
        Public Text2 As String
        Public Count3 As Integer
        Public Text3 As String
        Public Count4 As Integer
        Public Text4 As String
        Public Count5 As Integer
        Public Text5 As String
        Public Count6 As Integer
        Public Text6 As String
        Public Count7 As Integer
        Public Text7 As String
        Public Measure10 As Single
        Public Measure11 As Single
        Public Measure12 As Single
        Public Measure13 As Single
        Public Text8 As String
        Public Text9 As String
        Public Measure14 As Single
        Public Text10 As String
        Public Text11 As String
        Public Measure15 As Single
        Public Measure16 As Single
        Public Measure17 As Single
        Public Count8 As Integer
        Public Measure18 As Single
        Public Text12 As String
    End Structure

    ''' <summary>
    ''' One string, two Long stamps and twelve integer counts, all zero or Nothing by default.
    ''' </summary>
    Public Structure Meta
        Public Text1 As String
        Public Stamp1 As Long
        Public Stamp2 As Long
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Count9 As Integer
        Public Count10 As Integer
        Public Count11 As Integer
        Public Count12 As Integer
    End Structure

    ''' <summary>
    ''' A flat record used as the element type of Group.Entries. Its measures are Single, so values
    ''' assigned from Double are rounded to single precision.
    ''' </summary>
    Public Structure Entry
        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Text5 As String
        Public Text6 As String
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Measure8 As Single
        Public Text7 As String
        Public Text8 As String
        Public Text9 As String
        Public Measure9 As Single
        Public Measure10 As Single
        Public Measure11 As Single
        Public Measure12 As Single
        Public Text10 As String
        Public Text11 As String
        Public Measure13 As Single
        Public Measure14 As Single
        Public Measure15 As Single
        Public Measure16 As Single
        Public Text12 As String
        Public Text13 As String
        Public Measure17 As Single
        Public Measure18 As Single
        Public Measure19 As Single
        Public Measure20 As Single
        Public Measure21 As Single
        Public Measure22 As Single
        Public Measure23 As Single
        Public Measure24 As Single
        Public Measure25 As Single
        Public Measure26 As Single
        Public Text14 As String
        Public Count1 As Integer
        Public Text15 As String
    End Structure

    ''' <summary>
    ''' A flat record of strings, Single measures, two counts and a Boolean. Enabled starts as
    ''' False.
    ''' </summary>
    Public Structure Card
        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Text4 As String
        Public Text5 As String
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Measure8 As Single
        Public Text6 As String
        Public Text7 As String
        Public Measure9 As Single
        Public Measure10 As Single
        Public Measure11 As Single
        Public Measure12 As Single
        Public Text8 As String
        Public Text9 As String
        Public Measure13 As Single
        Public Measure14 As Single
        Public Measure15 As Single
        Public Measure16 As Single
        Public Measure17 As Single
        Public Measure18 As Single
        Public Measure19 As Single
        Public Measure20 As Single
        Public Measure21 As Single
        Public Measure22 As Single
        Public Measure23 As Single
        Public Text10 As String
        Public Text11 As String
        Public Text12 As String
        Public Count1 As Integer
        Public Enabled As Boolean
        Public Count2 As Integer
    End Structure

    ''' <summary>
    ''' A small element record stored in Panel.Sections and Panel.Subsections.
    ''' </summary>
    Public Structure Stage
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
    End Structure

    ''' <summary>
    ''' The same field shape as Stage and Badge, but a separate type, so values must be copied field
    ''' by field between them. Sheet embeds four of these.
    ''' </summary>
    Public Structure Marker
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
    End Structure

    ''' <summary>
    ''' The element type of Frame.Parts and Layer.Parts.
    ''' </summary>
    Public Structure Badge
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
    End Structure

    ''' <summary>
    ''' The element type of Unit.Fs2: three strings and three Single measures.
    ''' </summary>
    Public Structure Beam
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Text3 As String
        Public Measure2 As Single
        Public Measure3 As Single
    End Structure

    ''' <summary>
    ''' The element type of Unit.Gs2, made only of strings and integers.
    ''' </summary>
    Public Structure Join
        Public Text1 As String
        Public Text2 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Text3 As String
        Public Count5 As Integer
        Public Count6 As Integer
    End Structure

    ''' <summary>
    ''' The element type of Unit.Hs2, mixing integer counts with Single measures.
    ''' </summary>
    Public Structure Line
        Public Text1 As String
        Public Text2 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Text3 As String
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Text4 As String
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' The element type of Region.Cells. It has the same fields as Edge but is a distinct type.
    ''' </summary>
    Public Structure Cell
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Text3 As String
        Public Measure2 As Single
    End Structure

    ''' <summary>
    ''' The element type of Region.Js2.
    ''' </summary>
    Public Structure Plate
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
        Public Count4 As Integer
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' The element type of Region.Ks2: one string and twelve integer counts.
    ''' </summary>
    Public Structure Knot
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Count9 As Integer
        Public Count10 As Integer
        Public Count11 As Integer
        Public Count12 As Integer
    End Structure

    ''' <summary>
    ''' Two integers and two strings, embedded eight times in each Sheet.
    ''' </summary>
    Public Structure Crate
        Public Count1 As Integer
        Public Text1 As String
        Public Count2 As Integer
        Public Text2 As String
    End Structure

    ''' <summary>
    ''' The element type of Bundle.Items.
    ''' </summary>
    Public Structure Pin
        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
        Public Measure1 As Single
        Public Text4 As String
        Public Text5 As String
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
    End Structure

    ''' <summary>
    ''' A flat record of strings, Single measures and three counts. No other structure in Records
    ''' refers to it.
    ''' </summary>
    Public Structure Pack
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Text3 As String
        Public Measure3 As Single
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Text4 As String
        Public Text5 As String
        Public Text6 As String
        Public Text7 As String
        Public Text8 As String
        Public Text9 As String
        Public Text10 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Text11 As String
    End Structure

    ''' <summary>
    ''' The element type of Unit.Fs. It has the same fields as Beam, in the same order, but is a
    ''' separate type.
    ''' </summary>
    Public Structure Strip
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Text3 As String
        Public Measure2 As Single
        Public Measure3 As Single
    End Structure

    ''' <summary>
    ''' The element type of Unit.Gs, mostly integer counts with a few strings.
    ''' </summary>
    Public Structure Shelf
        Public Text1 As String
        Public Text2 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Text3 As String
        Public Text4 As String
        Public Text5 As String
        Public Count4 As Integer
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Count9 As Integer
        Public Text6 As String
        Public Count10 As Integer
        Public Count11 As Integer
        Public Text7 As String
        Public Count12 As Integer
        Public Count13 As Integer
    End Structure

    ''' <summary>
    ''' The element type of Unit.Hs, the largest fixed array in Unit.
    ''' </summary>
    Public Structure Tab
        Public Text1 As String
        Public Count1 As Integer
        Public Text2 As String
        Public Text3 As String
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
    End Structure

    ''' <summary>
    ''' The element type of Region.Js.
    ''' </summary>
    Public Structure Edge
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Text3 As String
        Public Measure2 As Single
    End Structure

    ''' <summary>
    ''' The element type of Region.Ks.
    ''' </summary>
    Public Structure Seal
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
        Public Text5 As String
        Public Count4 As Integer
    End Structure

End Class

''' <summary>
''' Nested record types, nearly all flat, plus one instance field. Only Budget and Ledger carry
''' methods.
''' </summary>
Public Class Catalog

    ''' <summary>
    ''' An instance field, so each Catalog object holds its own [Option] value. The brackets are
    ''' needed because Option is a VB keyword. Since [Option] is a structure, reading Setting into a
    ''' local variable gives a copy, and changes to that copy do not reach the Catalog.
    ''' </summary>
    Public Setting As [Option]

    ''' <summary>
    ''' A single Single field. A new Budget holds 0 until Reset sets the value below.
    ''' </summary>
    Public Structure Budget
        Public Measure1 As Single

        ''' <summary>
        ''' Sets Measure1 to 40 rather than to zero, so code that tells a fresh Budget from a reset
        ''' one can tell them apart only after this call.
        ''' </summary>
        Public Sub Reset()
            Me.Measure1 = 40.0F
        End Sub
    End Structure

    ''' <summary>
    ''' Text and count fields plus an array of Span records sized by Initialize.
    ''' </summary>
    Public Structure Ledger
        Public Text1 As String
        Public Count1 As Integer
        Public Items() As Span
        Public Text2 As String
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Text3 As String

        ''' <summary>
        ''' Upper bound 8 gives Items nine Span slots, each starting with zero counts and measures.
        ''' </summary>
        Public Sub Initialize()
            Me.Items = New Span(8) {}
        End Sub
    End Structure

    ''' <summary>
    ''' A flat record of strings, Single measures and one count.
    ''' </summary>
    Public Structure Summary
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Text3 As String
        Public Measure4 As Single
        Public Count1 As Integer
        Public Measure5 As Single
        Public Text4 As String
    End Structure

    ''' <summary>
    ''' Integer counts broken up by strings. It has the same field sequence as Rack, but the two are
    ''' separate types.
    ''' </summary>
    Public Structure Ticket
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Text1 As String
        Public Count5 As Integer
        Public Count6 As Integer
        Public Text2 As String
        Public Count7 As Integer
        Public Count8 As Integer
        Public Text3 As String
        Public Count9 As Integer
        Public Count10 As Integer
        Public Text4 As String
        Public Count11 As Integer
        Public Count12 As Integer
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' A flat record of strings and Single measures.
    ''' </summary>
    Public Structure Receipt
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Text3 As String
        Public Text4 As String
        Public Measure5 As Single
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' Like Ticket but with a thirteenth count before the last string.
    ''' </summary>
    Public Structure Voucher
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Text1 As String
        Public Count5 As Integer
        Public Count6 As Integer
        Public Text2 As String
        Public Count7 As Integer
        Public Count8 As Integer
        Public Text3 As String
        Public Count9 As Integer
        Public Count10 As Integer
        Public Text4 As String
        Public Count11 As Integer
        Public Count12 As Integer
        Public Count13 As Integer
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' Strings, five Single measures and eleven integer counts.
    ''' </summary>
    Public Structure Invoice
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Count1 As Integer
        Public Measure4 As Single
        Public Measure5 As Single
        Public Text3 As String
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Count9 As Integer
        Public Count10 As Integer
        Public Count11 As Integer
        Public Text4 As String
    End Structure

    ''' <summary>
    ''' A flat record alternating strings and Single measures.
    ''' </summary>
    Public Structure Order
        Public Text1 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Text2 As String
        Public Measure3 As Single
        Public Text3 As String
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Text4 As String
    End Structure

    ''' <summary>
    ''' One Single measure among four strings.
    ''' </summary>
    Public Structure Coupon
        Public Text1 As String
        Public Measure1 As Single
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
    End Structure

    ''' <summary>
    ''' Two counts, three measures and four strings.
    ''' </summary>
    Public Structure Quote
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
    End Structure

    ''' <summary>
    ''' A flat record of strings, Single measures and counts, not related in type to Receipt.
    ''' </summary>
    Public Structure Receipt2
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Text3 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Text4 As String
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' The largest flat record in Catalog, with counts, measures and many strings. It has no
    ''' arrays, so its default value needs no setup.
    ''' </summary>
    Public Structure Ledger2
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure3 As Single
        Public Measure4 As Single
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Count9 As Integer
        Public Text2 As String
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Count10 As Integer
        Public Count11 As Integer
        Public Count12 As Integer
        Public Count13 As Integer
        Public Count14 As Integer
        Public Count15 As Integer
        Public Count16 As Integer
        Public Text3 As String
        Public Text4 As String
        Public Text5 As String
        Public Text6 As String
        Public Text7 As String
        Public Text8 As String
        Public Count17 As Integer
        Public Text9 As String
        Public Text10 As String
        Public Text11 As String
        Public Text12 As String
        Public Text13 As String
        Public Text14 As String
        Public Text15 As String
        Public Measure8 As Single
        Public Text16 As String
        Public Measure9 As Single
        Public Text17 As String
        Public Text18 As String
        Public Text19 As String
        Public Measure10 As Single
        Public Text20 As String
    End Structure

    ''' <summary>
    ''' Two Single measures mixed with four strings.
    ''' </summary>
    Public Structure Tag
        Public Text1 As String
        Public Measure1 As Single
        Public Text2 As String
        Public Measure2 As Single
        Public Text3 As String
        Public Text4 As String
    End Structure

    ''' <summary>
    ''' Two integers and two Single values. It is the element type of Ledger.Items.
    ''' </summary>
    Public Structure Span
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
    End Structure

    ''' <summary>
    ''' A flat record of strings, counts and Single measures.
    ''' </summary>
    Public Structure Slip
        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
        Public Measure1 As Single
        Public Text4 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Text5 As String
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure2 As Single
        Public Text6 As String
        Public Text7 As String
        Public Measure3 As Single
        Public Text8 As String
        Public Measure4 As Single
        Public Text9 As String
        Public Measure5 As Single
        Public Text10 As String
        Public Measure6 As Single
        Public Text11 As String
    End Structure

    ''' <summary>
    ''' Two integers and a string, held by Catalog.Setting. It is bracketed because Option is
    ''' reserved in VB.
    ''' </summary>
    Public Structure [Option]
        Public Count1 As Integer
        Public Count2 As Integer
        Public Text1 As String
    End Structure

    ''' <summary>
    ''' One string, four counts, twelve Single measures and a closing string.
    ''' </summary>
    Public Structure Token
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Measure8 As Single
        Public Measure9 As Single
        Public Measure10 As Single
        Public Measure11 As Single
        Public Measure12 As Single
        Public Text2 As String
    End Structure

    ''' <summary>
    ''' Mostly Single measures, grouped between strings.
    ''' </summary>
    Public Structure Mark
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Text3 As String
        Public Measure7 As Single
        Public Measure8 As Single
        Public Measure9 As Single
        Public Measure10 As Single
        Public Measure11 As Single
        Public Measure12 As Single
        Public Text4 As String
        Public Text5 As String
        Public Text6 As String
    End Structure

    ''' <summary>
    ''' Counts and measures plus two Char fields, which start as the null character.
    ''' </summary>
    Public Structure Label2
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Text2 As String
        Public Initial1 As Char
        Public Initial2 As Char
    End Structure

    ''' <summary>
    ''' Counts followed by alternating strings and Single measures.
    ''' </summary>
    Public Structure Rank
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Text2 As String
        Public Measure1 As Single
        Public Text3 As String
        Public Measure2 As Single
        Public Text4 As String
        Public Measure3 As Single
        Public Text5 As String
        Public Measure4 As Single
        Public Text6 As String
    End Structure

    ''' <summary>
    ''' Has the same field sequence as Ticket: counts broken up by five strings.
    ''' </summary>
    Public Structure Rack
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Text1 As String
        Public Count5 As Integer
        Public Count6 As Integer
        Public Text2 As String
        Public Count7 As Integer
        Public Count8 As Integer
        Public Text3 As String
        Public Count9 As Integer
        Public Count10 As Integer
        Public Text4 As String
        Public Count11 As Integer
        Public Count12 As Integer
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' Strings, Single measures and counts, with no arrays.
    ''' </summary>
    Public Structure Shelf2
        Public Text1 As String
        Public Text2 As String
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Text3 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Text4 As String
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' A flat record of counts, measures, strings and two Char fields.
    ''' </summary>
    Public Structure Bin
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure3 As Single
        Public Measure4 As Single
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Count9 As Integer
        Public Text2 As String
        Public Count10 As Integer
        Public Count11 As Integer
        Public Text3 As String
        Public Count12 As Integer
        Public Count13 As Integer
        Public Text4 As String
        Public Measure5 As Single
        Public Initial1 As Char
        Public Initial2 As Char
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' A long flat record of strings, counts and Single measures.
    ''' </summary>
    Public Structure Crate2
        Public Text1 As String
        Public Text2 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure3 As Single
        Public Measure4 As Single
        Public Text3 As String
        Public Measure5 As Single
        Public Text4 As String
        Public Text5 As String
        Public Measure6 As Single
        Public Text6 As String
        Public Measure7 As Single
        Public Text7 As String
        Public Measure8 As Single
        Public Text8 As String
        Public Measure9 As Single
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Count9 As Integer
        Public Count10 As Integer
        Public Count11 As Integer
        Public Count12 As Integer
        Public Text9 As String
    End Structure

    ''' <summary>
    ''' Counts and Single measures mixed with six strings.
    ''' </summary>
    Public Structure Pallet
        Public Text1 As String
        Public Text2 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure3 As Single
        Public Measure4 As Single
        Public Count5 As Integer
        Public Count6 As Integer
        Public Text3 As String
        Public Measure5 As Single
        Public Text4 As String
        Public Measure6 As Single
        Public Text5 As String
        Public Measure7 As Single
        Public Text6 As String
    End Structure

    ''' <summary>
    ''' One string, four counts and twelve Single measures, the same shape as Token.
    ''' </summary>
    Public Structure Bolt
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Measure7 As Single
        Public Measure8 As Single
        Public Measure9 As Single
        Public Measure10 As Single
        Public Measure11 As Single
        Public Measure12 As Single
        Public Text2 As String
    End Structure

    ''' <summary>
    ''' Strings, counts and Single measures in small groups.
    ''' </summary>
    Public Structure Hook
        Public Text1 As String
        Public Text2 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Measure1 As Single
        Public Measure2 As Single
        Public Measure3 As Single
        Public Text3 As String
        Public Count3 As Integer
        Public Count4 As Integer
        Public Measure4 As Single
        Public Measure5 As Single
        Public Measure6 As Single
        Public Text4 As String
        Public Text5 As String
        Public Text6 As String
    End Structure

    ''' <summary>
    ''' An integer with a Long stamp. Both are zero by default.
    ''' </summary>
    Public Structure Gauge
        Public Count1 As Integer
        Public Stamp As Long
    End Structure

End Class

''' <summary>
''' Double-precision point types and records built from arrays of them, plus two enums. None of
''' these structures has a setup method, so every array here stays Nothing until a caller assigns or
''' ReDims it.
''' </summary>
Public Class Matrix

    ''' <summary>
    ''' Three Double components. Vector2 below has the same fields, but the two types cannot be
    ''' assigned to each other without copying X, Y and Z.
    ''' </summary>
    Public Structure Vector3
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    ''' <summary>
    ''' A frame of Vector3 points with two counts and a Double measure. Vectors must be created by
    ''' the caller before it is indexed.
    ''' </summary>
    Public Structure Frame2
        Public Count1 As Integer
        Public Measure1 As Double
        Public Count2 As Integer
        Public Vectors() As Vector3
    End Structure

    ''' <summary>
    ''' Counts, Long stamps, strings, Double measures and an array of Frame2 records. Both Frames
    ''' and each frame's Vectors start as Nothing, so each level must be allocated separately.
    ''' </summary>
    Public Structure Model
        Public Count1 As Integer
        Public Count2 As Integer
        Public Stamp1 As Long
        Public Text1 As String
        Public Count3 As Integer
        Public Stamp2 As Long
        Public Text2 As String
        Public Count4 As Integer
        Public Measure1 As Double
        Public Count5 As Integer
        Public Text3 As String
        Public Measure2 As Double
        Public Measure3 As Double
        Public Measure4 As Double
        Public Measure5 As Double
        Public Measure6 As Double
        Public Measure7 As Double
        Public Measure8 As Double
        Public Frames() As Frame2
        Public Stamp3 As Long
        Public Stamp4 As Long
        Public Stamp5 As Long
        Public Stamp6 As Long
        Public Stamp7 As Long
        Public Text4 As String
        Public Text5 As String
    End Structure

    ''' <summary>
    ''' Despite its name, it carries X, Y and Z Doubles, exactly like Vector3. It is the point type
    ''' used by every structure below.
    ''' </summary>
    Public Structure Vector2
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    ''' <summary>
    ''' Frame2's shape, but holding Vector2 points.
    ''' </summary>
    Public Structure Frame3
        Public Count1 As Integer
        Public Measure1 As Double
        Public Count2 As Integer
        Public Vectors() As Vector2
    End Structure

    ''' <summary>
    ''' An array of Vector2 points and an array of Frame3 records, plus text and counts. Both arrays
    ''' must be created by the caller.
    ''' </summary>
    Public Structure Sprite
        Public Vectors() As Vector2
        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Frames() As Frame3
    End Structure

    ''' <summary>
    ''' Embeds Head and Tail points by value alongside a Vector2 array. Head and Tail start at 0, 0,
    ''' 0 and need no allocation, unlike Vectors.
    ''' </summary>
    Public Structure Bone
        Public Count1 As Integer
        Public Measure1 As Double
        Public Count2 As Integer
        Public Vectors() As Vector2
        Public Head As Vector2
        Public Tail As Vector2
    End Structure

    ''' <summary>
    ''' Embeds a Bone as Root, so copying a Rig copies Root's scalars and points. The Vectors array
    ''' inside Root is still shared by reference with the copy.
    ''' </summary>
    Public Structure Rig
        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
        Public Root As Bone
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Frames() As Frame3
        Public Frames2() As Frame3
    End Structure

    ''' <summary>
    ''' Two counts and six independent Vector2 arrays. Nothing here requires the arrays to have
    ''' equal lengths.
    ''' </summary>
    Public Structure Clip
        Public Count1 As Integer
        Public Vectors() As Vector2
        Public Vectors2() As Vector2
        Public Vectors3() As Vector2
        Public Count2 As Integer
        Public Vectors4() As Vector2
        Public Vectors5() As Vector2
        Public Vectors6() As Vector2
    End Structure

    ''' <summary>
    ''' Two integer start and end pairs. No member enforces that a start is at most its end.
    ''' </summary>
    Public Structure Range
        Public Start1 As Integer
        Public End1 As Integer
        Public Start2 As Integer
        Public End2 As Integer
    End Structure

    ''' <summary>
    ''' A composite record: counts, four embedded Vector2 positions, an embedded Range, and arrays
    ''' of Range3, Sprite, Rig and Clip values. Each array, and every array nested inside its
    ''' elements, starts as Nothing and must be allocated level by level.
    ''' </summary>
    Public Structure Actor
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Pos1 As Vector2
        Public Pos2 As Vector2
        Public Pos3 As Vector2
        Public Pos4 As Vector2
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
        Public Count8 As Integer
        ''' <summary>
        ''' Range3 uses Double bounds, unlike the integer Range stored in Range2 just below.
        ''' </summary>
        Public Links() As Range3
        Public Range2 As Range
        Public Count9 As Integer
        Public Sprites() As Sprite
        Public Count10 As Integer
        Public Rigs() As Rig
        Public Clips() As Clip
        Public Count11 As Integer
        Public Sprites2() As Sprite
    End Structure

    ''' <summary>
    ''' Two counts, a string and an array of Path records.
    ''' </summary>
    Public Structure Group2
        Public Count1 As Integer
        Public Text1 As String
        Public Count2 As Integer
        Public Entries() As Path
    End Structure

    ''' <summary>
    ''' Backed by Integer with values 0 to 3. A default [Event] has Mode 0, which reads as Off.
    ''' Casting any other integer to Mode does not throw, so code that switches on it should handle
    ''' values outside 0 to 3.
    ''' </summary>
    Public Enum Mode As Integer
        Off = 0
        Low = 1
        Medium = 2
        High = 3
    End Enum

    ''' <summary>
    ''' Two counts with a Long stamp, embedded four times in Timeline.
    ''' </summary>
    Public Structure Sample
        Public Count1 As Integer
        Public Stamp As Long
        Public Count2 As Integer
    End Structure

    ''' <summary>
    ''' Consecutive values 0 to 42, each name ending in its own number, so CType(n, [Step]) for n in
    ''' that range gives the member whose name ends in n. Casts outside the range are not checked by
    ''' VB and give unnamed values. The brackets are needed because Step is a VB keyword.
    ''' </summary>
    Public Enum [Step] As Integer
        Step0 = 0
        Step1 = 1
        Step2 = 2
        Step3 = 3
        Step4 = 4
        Step5 = 5
        Step6 = 6
        Step7 = 7
        Step8 = 8
        Step9 = 9
        Step10 = 10
        Step11 = 11
        Step12 = 12
        Step13 = 13
        Step14 = 14
        Step15 = 15
        Step16 = 16
        Step17 = 17
        Step18 = 18
        Step19 = 19
        Step20 = 20
        Step21 = 21
        Step22 = 22
        Step23 = 23
        Step24 = 24
        Step25 = 25
        Step26 = 26
        Step27 = 27
        Step28 = 28
        Step29 = 29
        Step30 = 30
        Step31 = 31
        Step32 = 32
        Step33 = 33
        Step34 = 34
        Step35 = 35
        Step36 = 36
        Step37 = 37
        Step38 = 38
        Step39 = 39
        Step40 = 40
        Step41 = 41
        Step42 = 42
    End Enum

    ''' <summary>
    ''' Double start and end values. [End] is bracketed because End is a VB keyword.
    ''' </summary>
    Public Structure Range3
        Public Start As Double
        Public [End] As Double
    End Structure

    ''' <summary>
    ''' Three counts, a Vector2 array and two Single measures. It is the element type of
    ''' Group2.Entries.
    ''' </summary>
    Public Structure Path
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Vectors() As Vector2
        Public Measure1 As Single
        Public Measure2 As Single
    End Structure

    ''' <summary>
    ''' Counts, two embedded positions, strings, a Long stamp and an array of Group2. The Groups
    ''' array, each group's Entries, and each path's Vectors must each be allocated separately.
    ''' </summary>
    Public Structure Track
        Public Text1 As String
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Pos1 As Vector2
        Public Pos2 As Vector2
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
        Public Count4 As Integer
        Public Stamp As Long
        Public Groups() As Group2
    End Structure

    ''' <summary>
    ''' Eight counts, a string, two embedded positions and a Mode. It is bracketed because Event is
    ''' a VB keyword.
    ''' </summary>
    Public Structure [Event]
        Public Count1 As Integer
        Public Count2 As Integer
        Public Count3 As Integer
        Public Count4 As Integer
        Public Count5 As Integer
        Public Count6 As Integer
        Public Count7 As Integer
        Public Count8 As Integer
        Public Text1 As String
        Public Pos1 As Vector2
        Public Pos2 As Vector2
        ''' <summary>
        ''' The field and its type share the name Mode; inside this structure, a bare Mode refers to
        ''' the field.
        ''' </summary>
        Public Mode As Mode
    End Structure

    ''' <summary>
    ''' Four Sample values held inline, so a Timeline needs no allocation and copying it copies all
    ''' four.
    ''' </summary>
    Public Structure Timeline
        Public Span1 As Sample
        Public Span2 As Sample
        Public Span3 As Sample
        Public Span4 As Sample
    End Structure

End Class

''' <summary>
''' Integer constants whose names repeat their values, grouped by thousands and hundreds. Because
''' Const values are compiled into the code that uses them, changing a value here takes effect in
''' another assembly only after that assembly is rebuilt.
''' </summary>
Public Class Codes

    ''' <summary>
    ''' Each constant's value matches the digits in its name, so renumbering one also means renaming
    ''' it, or the name and value disagree.
    ''' </summary>
    Public Const Code1001 As Integer = 1001
    Public Const Code1002 As Integer = 1002
    Public Const Code1003 As Integer = 1003
    Public Const Code1004 As Integer = 1004
    Public Const Code1005 As Integer = 1005
    Public Const Code1006 As Integer = 1006
    Public Const Code1007 As Integer = 1007
    Public Const Code1008 As Integer = 1008
    Public Const Code1009 As Integer = 1009
    Public Const Code1010 As Integer = 1010
    Public Const Code1101 As Integer = 1101
    Public Const Code1102 As Integer = 1102
    Public Const Code1103 As Integer = 1103
    Public Const Code1104 As Integer = 1104
    Public Const Code1105 As Integer = 1105
    Public Const Code1106 As Integer = 1106
    Public Const Code2001 As Integer = 2001
    Public Const Code2002 As Integer = 2002
    Public Const Code2003 As Integer = 2003
    Public Const Code2004 As Integer = 2004
    Public Const Code2005 As Integer = 2005
    Public Const Code2006 As Integer = 2006
    Public Const Code2007 As Integer = 2007
    Public Const Code2008 As Integer = 2008
    Public Const Code2009 As Integer = 2009
    Public Const Code2010 As Integer = 2010
    Public Const Code2101 As Integer = 2101
    Public Const Code2102 As Integer = 2102
    Public Const Code2103 As Integer = 2103
    Public Const Code2104 As Integer = 2104
    Public Const Code2105 As Integer = 2105
    Public Const Code2106 As Integer = 2106
    Public Const Code2107 As Integer = 2107
    Public Const Code2108 As Integer = 2108
    Public Const Code2109 As Integer = 2109
    Public Const Code2201 As Integer = 2201
    Public Const Code2202 As Integer = 2202
    Public Const Code2203 As Integer = 2203
    Public Const Code2204 As Integer = 2204
    Public Const Code2205 As Integer = 2205
    Public Const Code2206 As Integer = 2206
    Public Const Code2207 As Integer = 2207
    Public Const Code2208 As Integer = 2208
    Public Const Code2209 As Integer = 2209
    Public Const Code2210 As Integer = 2210
    Public Const Code2211 As Integer = 2211
    Public Const Code2301 As Integer = 2301
    Public Const Code2302 As Integer = 2302
    Public Const Code2303 As Integer = 2303
    Public Const Code2304 As Integer = 2304
    Public Const Code2305 As Integer = 2305
    Public Const Code2306 As Integer = 2306
    Public Const Code2307 As Integer = 2307
    Public Const Code2308 As Integer = 2308
    Public Const Code2309 As Integer = 2309
    Public Const Code2401 As Integer = 2401
    Public Const Code2402 As Integer = 2402
    Public Const Code2403 As Integer = 2403
    Public Const Code2404 As Integer = 2404
    Public Const Code2405 As Integer = 2405
    Public Const Code2406 As Integer = 2406
    Public Const Code2407 As Integer = 2407
    Public Const Code2408 As Integer = 2408
    Public Const Code2409 As Integer = 2409
    Public Const Code2410 As Integer = 2410
    Public Const Code2411 As Integer = 2411
    Public Const Code2412 As Integer = 2412
    Public Const Code2413 As Integer = 2413
    Public Const Code2501 As Integer = 2501
    Public Const Code2502 As Integer = 2502
    Public Const Code2503 As Integer = 2503
    Public Const Code2504 As Integer = 2504
    Public Const Code2505 As Integer = 2505
    Public Const Code2506 As Integer = 2506
    Public Const Code3001 As Integer = 3001
    Public Const Code3002 As Integer = 3002
    Public Const Code3003 As Integer = 3003
    Public Const Code3004 As Integer = 3004
    Public Const Code3005 As Integer = 3005
    Public Const Code3101 As Integer = 3101
    Public Const Code3102 As Integer = 3102
    Public Const Code3103 As Integer = 3103
    Public Const Code3104 As Integer = 3104
    Public Const Code3105 As Integer = 3105
    Public Const Code3106 As Integer = 3106
    Public Const Code3107 As Integer = 3107
    Public Const Code3201 As Integer = 3201
    Public Const Code3202 As Integer = 3202
    Public Const Code3203 As Integer = 3203
    Public Const Code3204 As Integer = 3204
    Public Const Code3205 As Integer = 3205
    Public Const Code3206 As Integer = 3206
    Public Const Code3301 As Integer = 3301
    Public Const Code3302 As Integer = 3302
    Public Const Code3303 As Integer = 3303
    Public Const Code3304 As Integer = 3304
    Public Const Code3305 As Integer = 3305
    Public Const Code3306 As Integer = 3306
    Public Const Code3307 As Integer = 3307
    Public Const Code3308 As Integer = 3308
    Public Const Code3401 As Integer = 3401
    Public Const Code3402 As Integer = 3402
    Public Const Code3403 As Integer = 3403
    Public Const Code3404 As Integer = 3404
    Public Const Code3405 As Integer = 3405
    Public Const Code3406 As Integer = 3406
    Public Const Code3501 As Integer = 3501
    Public Const Code3502 As Integer = 3502
    Public Const Code3503 As Integer = 3503
    Public Const Code3504 As Integer = 3504
    Public Const Code3505 As Integer = 3505
    Public Const Code3506 As Integer = 3506
    Public Const Code3601 As Integer = 3601
    Public Const Code3602 As Integer = 3602
    Public Const Code3603 As Integer = 3603
    Public Const Code3604 As Integer = 3604
    Public Const Code3605 As Integer = 3605
    Public Const Code3701 As Integer = 3701
    Public Const Code3702 As Integer = 3702
    Public Const Code3703 As Integer = 3703
    Public Const Code3704 As Integer = 3704
    Public Const Code3705 As Integer = 3705
    Public Const Code3706 As Integer = 3706
    Public Const Code3801 As Integer = 3801
    Public Const Code3802 As Integer = 3802
    Public Const Code3803 As Integer = 3803
    Public Const Code3804 As Integer = 3804
    Public Const Code3805 As Integer = 3805
    Public Const Code3806 As Integer = 3806
    Public Const Code3807 As Integer = 3807
    Public Const Code3808 As Integer = 3808
    Public Const Code3809 As Integer = 3809
    Public Const Code5001 As Integer = 5001
    Public Const Code5002 As Integer = 5002
    Public Const Code5003 As Integer = 5003
    Public Const Code5004 As Integer = 5004
    Public Const Code5005 As Integer = 5005
    Public Const Code5006 As Integer = 5006
    Public Const Code5007 As Integer = 5007
    Public Const Code5008 As Integer = 5008
    Public Const Code5009 As Integer = 5009
    Public Const Code5010 As Integer = 5010
    Public Const Code6101 As Integer = 6101
    Public Const Code6102 As Integer = 6102
    Public Const Code6103 As Integer = 6103
    Public Const Code6104 As Integer = 6104
    Public Const Code6105 As Integer = 6105
    Public Const Code6106 As Integer = 6106
    Public Const Code6107 As Integer = 6107
    Public Const Code6108 As Integer = 6108
    Public Const Code6201 As Integer = 6201
    Public Const Code6202 As Integer = 6202
    Public Const Code6203 As Integer = 6203
    Public Const Code6204 As Integer = 6204
    Public Const Code6205 As Integer = 6205
    Public Const Code6206 As Integer = 6206
    Public Const Code6301 As Integer = 6301
    Public Const Code6302 As Integer = 6302
    Public Const Code6303 As Integer = 6303
    Public Const Code6304 As Integer = 6304
    Public Const Code6305 As Integer = 6305
    Public Const Code6306 As Integer = 6306
    Public Const Code6307 As Integer = 6307
    Public Const Code6308 As Integer = 6308
    Public Const Code6309 As Integer = 6309
    Public Const Code6310 As Integer = 6310
    Public Const Code6401 As Integer = 6401
    Public Const Code6402 As Integer = 6402
    Public Const Code6403 As Integer = 6403
    Public Const Code6404 As Integer = 6404
    Public Const Code6405 As Integer = 6405
    Public Const Code6406 As Integer = 6406
    Public Const Code6407 As Integer = 6407
    Public Const Code6408 As Integer = 6408
    Public Const Code6409 As Integer = 6409
    Public Const Code7001 As Integer = 7001
    Public Const Code7002 As Integer = 7002
    Public Const Code7003 As Integer = 7003
    Public Const Code7004 As Integer = 7004
    Public Const Code7005 As Integer = 7005
    Public Const Code7006 As Integer = 7006
    Public Const Code7007 As Integer = 7007
    Public Const Code7008 As Integer = 7008
    Public Const Code7009 As Integer = 7009
    Public Const Code7010 As Integer = 7010
    ''' <summary>
    ''' The last four are declared out of numeric order, so code should not rely on declaration
    ''' order for ranges.
    ''' </summary>
    Public Const Code9999 As Integer = 9999
    Public Const Code9998 As Integer = 9998
    Public Const Code8888 As Integer = 8888
    Public Const Code8889 As Integer = 8889

End Class

''' <summary>
''' A holder of fourteen arrays of one small text record type.
''' </summary>
Public Class Tables

    ''' <summary>
    ''' Fourteen independent arrays of Tables.Row. Each array can be resized on its own; resizing
    ''' one has no effect on the others.
    ''' </summary>
    Public Structure Buckets
        Public Bucket1() As Tables.Row
        Public Bucket2() As Tables.Row
        Public Bucket3() As Tables.Row
        Public Bucket4() As Tables.Row
        Public Bucket5() As Tables.Row
        Public Bucket6() As Tables.Row
        Public Bucket7() As Tables.Row
        Public Bucket8() As Tables.Row
        Public Bucket9() As Tables.Row
        Public Bucket10() As Tables.Row
        Public Bucket11() As Tables.Row
        Public Bucket12() As Tables.Row
        Public Bucket13() As Tables.Row
        Public Bucket14() As Tables.Row

        ''' <summary>
        ''' Gives every bucket exactly one slot, at index 0, holding a Row whose three strings are
        ''' Nothing. Adding rows means ReDim Preserve on the specific bucket of the actual variable,
        ''' not on a copy of the structure.
        ''' </summary>
        Public Sub Allocate()
            Me.Bucket1 = New Tables.Row(0) {}
            Me.Bucket2 = New Tables.Row(0) {}
            Me.Bucket3 = New Tables.Row(0) {}
            Me.Bucket4 = New Tables.Row(0) {}
            Me.Bucket5 = New Tables.Row(0) {}
            Me.Bucket6 = New Tables.Row(0) {}
            Me.Bucket7 = New Tables.Row(0) {}
            Me.Bucket8 = New Tables.Row(0) {}
            Me.Bucket9 = New Tables.Row(0) {}
            Me.Bucket10 = New Tables.Row(0) {}
            Me.Bucket11 = New Tables.Row(0) {}
            Me.Bucket12 = New Tables.Row(0) {}
            Me.Bucket13 = New Tables.Row(0) {}
            Me.Bucket14 = New Tables.Row(0) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Three strings, the element type of every bucket in Buckets.
    ''' </summary>
    Public Structure Row
        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
    End Structure

End Class

End Namespace
