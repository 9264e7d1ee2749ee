' Holds records for grid data. KEI001Structure keeps scalar settings, while KEI002Structure,
' BasicGridStructure and KeiTnameStructure size their arrays from SIRCADdata.Nspx, Nspy and Nspz.
' Those counts must be set before Initialize runs, because the arrays are sized once from the
' values read at that moment and do not follow later changes.
Namespace UpdateMSExcel
Public Class ScadKEIStructure

    Structure KEI001Structure
        Dim Title As String
        Dim Type As Integer
        Dim Xspan As Integer
        Dim Yspan As Integer
        Dim Zkai1 As Integer
        Dim Zkai2 As Integer
        Dim Zkai3 As Integer
        Dim KKAI As Integer
        Dim GL As Long
        Dim NearL As Integer

        ''' <summary>
        ''' Resets all ten fields, so one call clears a reused instance.
        ''' </summary>
        Public Sub Initialize()
            Title = ""
            Type = 0
            Xspan = 0
            Yspan = 0
            Zkai1 = 0
            Zkai2 = 0
            Zkai3 = 0
            KKAI = 0
            GL = 0
            NearL = 0
        End Sub

    End Structure

    Structure KEI002Structure
        Dim Xspan() As Integer
        Dim Yspan() As Integer
        Dim Zspan() As Integer

        ''' <summary>
        ''' Each span array gets N+1 entries, indices 0 to N. With Nspx = 4, Xspan has 5 elements,
        ''' one fewer than Xpos in BasicGridStructure. ReDim without Preserve drops any earlier
        ''' values.
        ''' </summary>
        Public Sub Initialize()
            ReDim Xspan(SIRCADdata.Nspx)
            ReDim Yspan(SIRCADdata.Nspy)
            ReDim Zspan(SIRCADdata.Nspz)
        End Sub

    End Structure

    Structure BasicGridStructure
        Dim Xpos() As Double
        Dim Ypos() As Double
        Dim Zpos() As Double

        ''' <summary>
        ''' Each position array gets N+2 entries, indices 0 to N+1; with Nspx = 4, Xpos runs 0 to 5.
        ''' The bounds match KeiTnameStructure, so an index valid here is valid there.
        ''' </summary>
        Public Sub Initialize()
            ReDim Xpos(SIRCADdata.Nspx + 1)
            ReDim Ypos(SIRCADdata.Nspy + 1)
            ReDim Zpos(SIRCADdata.Nspz + 1)
        End Sub

    End Structure

    Structure KeiToriStructure
        Dim Flag As Char
        Dim X As Single
        Dim Y As Single
        Dim Z As Single

        Public Sub Initialize()

        End Sub

    End Structure

    Structure KeiMoveStructure
        Dim XSX As Single
        Dim XSY As Single
        Dim XSZ As Single
        Dim XEX As Single
        Dim XEY As Single
        Dim XEZ As Single
        Dim YSX As Single
        Dim YSY As Single
        Dim YSZ As Single
        Dim YEX As Single
        Dim YEY As Single
        Dim YEZ As Single
        Dim ZSX As Single
        Dim ZSY As Single
        Dim ZSZ As Single
        Dim ZEX As Single
        Dim ZEY As Single
        Dim ZEZ As Single

        Public Sub Initialize()

        End Sub

    End Structure

    Structure KeiTnameStructure
        Dim X() As String
        Dim Y() As String
        Dim Z() As String
        Dim ZOrigin() As String
        Dim KEI As String
        Dim Shu As Integer

        ''' <summary>
        ''' ZOrigin gets the same bounds as Z, 0 to Nspz+1, and every element of the four arrays
        ''' starts as Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim X(SIRCADdata.Nspx + 1)
            ReDim Y(SIRCADdata.Nspy + 1)
            ReDim Z(SIRCADdata.Nspz + 1)
            ReDim ZOrigin(SIRCADdata.Nspz + 1)
        End Sub

    End Structure

End Class
End Namespace
