Namespace UpdateMSExcel
''' <summary>
''' Materials of the polygons, read from $MateFileConc, $MateFileBar and $MateFileSteel by
''' SIRCADReadHAI.ReadMateFile_Conc / _Bar / _Steel. PolyRec is the record in PolygonArrayNew.
''' </summary>
Public Class MaterialStructure
    Public Structure ConcStructure
        Public PolyRec As Integer
        Public ConcType As String
        Public ConcFC As Single
    End Structure

    Public Structure RebarStructure
        Public PolyRec As Integer
        Public Syukin As String
        Public ObiAba As String
    End Structure

    Public Structure SteelStructure
        Public PolyRec As Integer
        Public MM() As String
    End Structure
End Class
End Namespace
