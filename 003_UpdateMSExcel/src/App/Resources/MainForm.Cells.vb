' These are helpers of the main form that read and update the shared ProjectState tables and the
' Cache dictionaries. ResolveCell takes an index into JointArray and picks one of four lookup
' branches by comparing a text field. Each branch yields a normalized row/column range and a group
' index, and the record is then registered under a key taken from DetailModel. ResolveLabel chains
' ClassifySuffix and MapSymbol, which share one exact-match lookup table. InitializeData must run
' before GetFieldText, because it sizes the SectionArray that GetFieldText reads by section index.
Namespace App.Resources
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registers the JointArray entry at index i in the Cache dictionaries; elemento_encontrado is
    ''' never reassigned, so the returned value is False on every path, and i is only read, never
    ''' written back.
    ''' </summary>
    Private Function ResolveCell(ByRef i As Integer) As Boolean
        Dim elemento_encontrado As Boolean = False
        Dim num_pla_relacionada, pos_pla_relacionada As Integer
        Dim direccionar_filas_important As String = ""

        ' i must be a valid index into JointArray; an out-of-range value throws before any branch
        ' runs.
        num_pla_relacionada = ProjectState.JointArray(i).bis
        pos_pla_relacionada = ProjectState.JointArray(i).bit
        Dim nit_pla_relacionada As Long = ProjectState.JointArray(i).biu
        Dim alc_pla_relacionada As String = ProjectState.JointArray(i).biv
        Dim tpe_pla_relacionada As Integer = ProjectState.JointArray(i).biw
        Dim cen_pla_relacionada As String = ProjectState.JointArray(i).biy
        Dim tac_pla_relacionada As Integer = ProjectState.JointArray(i).biz
        Dim cta_pla_relacionada As Double = ProjectState.JointArray(i).bja
        Dim poc_pla_relacionada As Integer = ProjectState.JointArray(i).bjb
        Dim deo_pla_relacionada As String = ProjectState.JointArray(i).bjc
        Dim mnp_pla_relacionada As Double = ProjectState.JointArray(i).bjd
        Dim xmx_pla_relacionada As Double = ProjectState.JointArray(i).bje
        Dim xmn_pla_relacionada As Double = ProjectState.JointArray(i).bjf
        Dim xcx_pla_relacionada As Double = ProjectState.JointArray(i).bjg
        Dim xco_xml_pla_relacionada As Double = ProjectState.JointArray(i).bjh
        Dim yco_xml_pla_relacionada As Double = ProjectState.JointArray(i).bji
        Dim axm_pla_relacionada As Double = ProjectState.JointArray(i).bjj
        Dim glr1_relacionada As Integer = 0
        Dim glr2_relacionada As Integer = 0
        Dim glr3_relacionada As Integer = 0
        Dim glr4_relacionada As Integer = 0
        Dim polar_escala_predo As Boolean = False
        Dim polar_logo_relacionada As Boolean = False
        Dim polar_unidad_relacionada As Boolean = False

        ' Each branch below fills these four bounds and swaps them so that min <= max. If alc
        ' matches no branch they stay 0, and the l_min > 0 guard further down then blocks the
        ' range registration.
        Dim l_min_relacionada, l_max_relacionada, c_min_relacionada, c_max_relacionada As Integer
        Dim e, ugl, c_polartest, s, r As Integer
        Dim rx8, ry8 As Double

        ' This branch and the fourth one (the bxc branch) follow the same pattern: bpx receives
        ' tpe and the glr variables, and the resulting glr values select the record that becomes
        ' the current bwb.
        If alc_pla_relacionada = CStr(StringTable.DecodeAt2564Len12()) Then
            Call IndexHelper.bpx(CLng(tpe_pla_relacionada), glr1_relacionada, glr2_relacionada, glr3_relacionada, glr4_relacionada)
            ProjectState.bwb = ProjectState.bxa(glr1_relacionada, glr2_relacionada, glr3_relacionada, glr4_relacionada)
            ' Flag rule: when bcs equals the compared code, the flag is False if bcy or bda is
            ' positive, True if only bcu or bcw is positive, and stays False if all four are zero;
            ' any other bcs makes it True.
            If ProjectState.bwb.bcs = CStr(StringTable.DecodeAt152Len2()) Then
                If ProjectState.bwb.bcy > 0.0F Or ProjectState.bwb.bda > 0.0F Then
                    polar_escala_predo = False
                Else
                    If ProjectState.bwb.bcu > 0.0F Or ProjectState.bwb.bcw > 0.0F Then
                        polar_escala_predo = True
                    End If
                End If
            Else
                polar_escala_predo = True
            End If
            l_min_relacionada = ProjectState.bwb.bcm
            l_max_relacionada = ProjectState.bwb.bcp
            c_min_relacionada = ProjectState.bwb.bcn
            c_max_relacionada = ProjectState.bwb.bcq
            ' The source fields may be stored in either order, for example bcm = 9 and bcp = 3
            ' become l_min = 3 and l_max = 9; the column pair is handled the same way.
            If l_min_relacionada > l_max_relacionada Then
                l_min_relacionada = ProjectState.bwb.bcp
                l_max_relacionada = ProjectState.bwb.bcm
            End If
            If c_min_relacionada > c_max_relacionada Then
                c_min_relacionada = ProjectState.bwb.bcq
                c_max_relacionada = ProjectState.bwb.bcn
            End If
        ElseIf alc_pla_relacionada = CStr(StringTable.DecodeAt9000Len12()) Then
            ugl = 0
            c_polartest = 0
            e = 0
            s = 0
            r = 0
            ' Walks bxf from index 1 as running counts, where group e covers positions s..r. With
            ' bxf(1..3) = 2, 0, 3 and tpe = 4, the ranges are 1..2, 2..2 (empty group, so s = r)
            ' and 3..5, giving ugl = 3 and c_polartest = 4 - 3 + 1 = 2. If nothing matches, both
            ' stay 0 and bxe(0, 0) is read.
            For e = 1 To UBound(ProjectState.bxf)
                If ProjectState.bxf(e) > 0 Then
                    s = r + 1
                Else
                    s = r
                End If
                r = r + ProjectState.bxf(e)
                If s <= tpe_pla_relacionada And tpe_pla_relacionada <= r Then
                    ugl = e
                    c_polartest = tpe_pla_relacionada - s + 1
                    Exit For
                End If
            Next
            glr3_relacionada = ugl
            ProjectState.bwe = ProjectState.bxe(glr3_relacionada, c_polartest)
            ' Here the flag is True only when all four of bet, bev, ber and beq are zero.
            If ProjectState.bwe.bet = 0.0F And ProjectState.bwe.bev = 0.0F And ProjectState.bwe.ber = 0 And ProjectState.bwe.beq = 0 Then
                polar_escala_predo = True
            Else
                polar_escala_predo = False
            End If
            l_min_relacionada = ProjectState.bwe.bei
            l_max_relacionada = ProjectState.bwe.bem
            c_min_relacionada = ProjectState.bwe.bej
            c_max_relacionada = ProjectState.bwe.ben
            If l_min_relacionada > l_max_relacionada Then
                l_min_relacionada = ProjectState.bwe.bem
                l_max_relacionada = ProjectState.bwe.bei
            End If
            If c_min_relacionada > c_max_relacionada Then
                c_min_relacionada = ProjectState.bwe.ben
                c_max_relacionada = ProjectState.bwe.bej
            End If
        ElseIf alc_pla_relacionada = CStr(StringTable.DecodeAt856Len14()) Then

            ' This branch derives glr4 from geometry instead of from bpx. With xco = 10 and xmx =
            ' 4, rx8 = 6; with yco = 5 and xmn = 1, ry8 = 4; since 6 >= 4, glr4 = 0. Ties also
            ' give 0. The flag is not touched here and stays False.
            Call IndexHelper.bpx(CLng(tpe_pla_relacionada), glr1_relacionada, glr2_relacionada, glr3_relacionada)
            rx8 = xco_xml_pla_relacionada - xmx_pla_relacionada
            ry8 = yco_xml_pla_relacionada - xmn_pla_relacionada
            If rx8 >= ry8 Then
                glr4_relacionada = 0
            Else
                glr4_relacionada = 1
            End If

            ProjectState.bwa = ProjectState.bxm(glr1_relacionada, glr2_relacionada, glr3_relacionada)

            l_min_relacionada = ProjectState.bwa.bhm
            l_max_relacionada = ProjectState.bwa.bho
            c_min_relacionada = ProjectState.bwa.bhn
            c_max_relacionada = ProjectState.bwa.bhp
            If l_min_relacionada > l_max_relacionada Then
                l_min_relacionada = ProjectState.bwa.bho
                l_max_relacionada = ProjectState.bwa.bhm
            End If
            If c_min_relacionada > c_max_relacionada Then
                c_min_relacionada = ProjectState.bwa.bhp
                c_max_relacionada = ProjectState.bwa.bhn
            End If
        ElseIf alc_pla_relacionada = CStr(StringTable.DecodeAt1224Len12()) Then
            ' This bpx overload also receives the alc text itself, and bxc is then indexed by glr3
            ' together with the raw tpe value rather than by a derived position.
            Call IndexHelper.bpx(alc_pla_relacionada, CLng(tpe_pla_relacionada), glr3_relacionada, glr4_relacionada)
            ProjectState.bwd = ProjectState.bxc(glr3_relacionada, tpe_pla_relacionada)
            If ProjectState.bwd.bdn = CStr(StringTable.DecodeAt152Len2()) Then
                If ProjectState.bwd.bdt > 0.0F Or ProjectState.bwd.bdv > 0.0F Then
                    polar_escala_predo = False
                Else
                    If ProjectState.bwd.bdp > 0.0F Or ProjectState.bwd.bdr > 0.0F Then
                        polar_escala_predo = True
                    End If
                End If
            Else
                polar_escala_predo = True
            End If
            l_min_relacionada = ProjectState.bwd.bdd
            l_max_relacionada = ProjectState.bwd.bdh
            c_min_relacionada = ProjectState.bwd.bde
            c_max_relacionada = ProjectState.bwd.bdi
            If l_min_relacionada > l_max_relacionada Then
                l_min_relacionada = ProjectState.bwd.bdh
                l_max_relacionada = ProjectState.bwd.bdd
            End If
            If c_min_relacionada > c_max_relacionada Then
                c_min_relacionada = ProjectState.bwd.bdi
                c_max_relacionada = ProjectState.bwd.bde
            End If
        End If

        ' The outer cache key is read on every call. When no branch matched, glr3 is still 0 and
        ' adl(0) is used.
        direccionar_filas_important = ProjectState.DetailModel.adl(glr3_relacionada)
        ' Only two trimmed cen values lead to registration; any other value leaves both caches
        ' unchanged.
        Select Case Native.TrimEdges(cen_pla_relacionada)
            Case CStr(StringTable.DecodeAt8650Len12())
                ' glr4, which is still 0 unless a branch set it, is stored on the record before
                ' the record is placed in the cache.
                ProjectState.btl = ProjectState.bvb(tac_pla_relacionada)
                ProjectState.btl.Count5 = glr4_relacionada
                ' Takes the first byg entry from index 1 whose bpb equals i and builds Text8 from
                ' a fixed prefix plus bpd. If no entry matches, Text8 keeps its previous value.
                For w = 1 To UBound(ProjectState.byg)
                    If ProjectState.byg(w).bpb = i Then
                        ProjectState.btl.Text8 = CStr(StringTable.DecodeAt18376Len4()) + CStr(ProjectState.byg(w).bpd)
                        Exit For
                    End If
                Next

                ' kb is a two-level dictionary: the outer key comes from adl, the inner key is
                ' deo. The first record registered for a pair wins, and later duplicates are
                ' skipped silently, which avoids the exception Dictionary.Add throws on an
                ' existing key.
                If Cache.kb.ContainsKey(direccionar_filas_important) Then
                    If Cache.kb(direccionar_filas_important).ContainsKey(deo_pla_relacionada) Then

                    Else
                        Cache.kb(direccionar_filas_important).Add(deo_pla_relacionada, ProjectState.btl)
                    End If
                Else
                    Dim diccionario_dumy1 As New Dictionary(Of String, Records.Frame)
                    diccionario_dumy1.Add(deo_pla_relacionada, ProjectState.btl)
                    Cache.kb.Add(direccionar_filas_important, diccionario_dumy1)
                End If

                ' Range keys are added only when min > 0 and max is below the array length on both
                ' axes; because min <= max after the swaps, all four adj/adk lookups are then in
                ' range. The formatted key maps to deo, and the first registration wins.
                If l_min_relacionada > 0 And l_max_relacionada < ProjectState.DetailModel.adj.Length And c_min_relacionada > 0 And c_max_relacionada < ProjectState.DetailModel.adk.Length Then
                    If Cache.ki.ContainsKey(String.Format(CStr(StringTable.DecodeAt12424Len38()), direccionar_filas_important, ProjectState.DetailModel.adj(l_min_relacionada), ProjectState.DetailModel.adj(l_max_relacionada), ProjectState.DetailModel.adk(c_min_relacionada), ProjectState.DetailModel.adk(c_max_relacionada))) Then
                    Else
                        Cache.ki.Add(String.Format(CStr(StringTable.DecodeAt12424Len38()), direccionar_filas_important, ProjectState.DetailModel.adj(l_min_relacionada), ProjectState.DetailModel.adj(l_max_relacionada), ProjectState.DetailModel.adk(c_min_relacionada), ProjectState.DetailModel.adk(c_max_relacionada)), deo_pla_relacionada)
                    End If
                End If


            ' Same pattern as the first case, but for the btm record, bvc, kc, Count1 and Text5.
            ' Both cases share ki, so a range key stored by either case blocks the same key from
            ' the other.
            Case CStr(StringTable.DecodeAt8610Len12())
                ProjectState.btm = ProjectState.bvc(tac_pla_relacionada)
                ProjectState.btm.Count1 = glr4_relacionada
                For w = 1 To UBound(ProjectState.byg)
                    If ProjectState.byg(w).bpb = i Then
                        ProjectState.btm.Text5 = CStr(StringTable.DecodeAt18376Len4()) + CStr(ProjectState.byg(w).bpd)
                        Exit For
                    End If
                Next
                If Cache.kc.ContainsKey(direccionar_filas_important) Then
                    If Cache.kc(direccionar_filas_important).ContainsKey(deo_pla_relacionada) Then

                    Else
                        Cache.kc(direccionar_filas_important).Add(deo_pla_relacionada, ProjectState.btm)
                    End If
                Else
                    Dim diccionario_dumy1 As New Dictionary(Of String, Records.Layer)
                    diccionario_dumy1.Add(deo_pla_relacionada, ProjectState.btm)
                    Cache.kc.Add(direccionar_filas_important, diccionario_dumy1)
                End If


                If l_min_relacionada > 0 And l_max_relacionada < ProjectState.DetailModel.adj.Length And c_min_relacionada > 0 And c_max_relacionada < ProjectState.DetailModel.adk.Length Then
                    If Cache.ki.ContainsKey(String.Format(CStr(StringTable.DecodeAt12424Len38()), direccionar_filas_important, ProjectState.DetailModel.adj(l_min_relacionada), ProjectState.DetailModel.adj(l_max_relacionada), ProjectState.DetailModel.adk(c_min_relacionada), ProjectState.DetailModel.adk(c_max_relacionada))) Then
                    Else
                        Cache.ki.Add(String.Format(CStr(StringTable.DecodeAt12424Len38()), direccionar_filas_important, ProjectState.DetailModel.adj(l_min_relacionada), ProjectState.DetailModel.adj(l_max_relacionada), ProjectState.DetailModel.adk(c_min_relacionada), ProjectState.DetailModel.adk(c_max_relacionada)), deo_pla_relacionada)
                    End If
                End If
        End Select
        Return elemento_encontrado
    End Function

    Private Sub ApplyFlags(ByVal i As Integer, ByVal ap As Integer, ByVal cop As Boolean)
    End Sub

    Private Sub ApplyFlagsWithResult(ByVal i As Integer, ByVal ap As Integer, ByVal cop As Boolean, ByRef cop_logo As Boolean)
    End Sub

    Private Sub ApplyTextFlags(ByVal i As Integer, ByVal ap As Integer, ByVal poc_pla_relacionada As String)

    End Sub

    ''' <summary>
    ''' Scans JointArray from 1 to bsx and collects every index whose bit is positive, bis is 2406,
    ''' biv equals cfg and biw equals ft. Slot 0 of the result is always 0 and the matches start at
    ''' slot 1, so for matches 3 and 7 the result is {0, 3, 7} and UBound gives the match count.
    ''' </summary>
    Private Function FindIndices(ByVal cfg As String, ByVal ft As Integer) As Integer()
        Dim cat(0) As Integer
        For m = 1 To ProjectState.bsx
            Dim num_pla_relacionada As Integer = ProjectState.JointArray(m).bis
            Dim pos_pla_relacionada As Integer = ProjectState.JointArray(m).bit
            Dim deo_pla_relacionada As String = ProjectState.JointArray(m).biv
            Dim tap As Integer = ProjectState.JointArray(m).biw
            If pos_pla_relacionada > 0 Then
                Select Case num_pla_relacionada
                    Case 2406
                        If deo_pla_relacionada = cfg And tap = ft Then
                            ' The array grows by one element per match, and Preserve keeps the
                            ' earlier matches.
                            ReDim Preserve cat(UBound(cat) + 1)
                            cat(UBound(cat)) = m
                        End If
                End Select
            End If
        Next
        Return cat
    End Function

    ''' <summary>
    ''' Picks one of the ReportStyle row arrays by descriptor, then returns Text3 of the first row
    ''' from index 1 whose Text1 and Text2 match. It returns an empty string when no row matches or
    ''' when the descriptor is unknown, because the one-element placeholder array makes the loop run
    ''' zero times.
    ''' </summary>
    Private Function FindNodeEntry(ByVal elm_var_descriptor As String, ByVal elm_var_indicador As String, ByVal elm_var_TypeImages As String) As String
        Dim var_atr_respues As String = ""
        Dim elm_iden_var(0) As Tables.Row
        Select Case elm_var_descriptor
            Case CStr(StringTable.DecodeAt5730Len6())
                ' The ReDim is replaced by the next assignment, which points elm_iden_var at the
                ' settings array itself, so the search reads the settings rows directly.
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.MainRows))
                elm_iden_var = AppSettings.ReportStyle.MainRows
            Case CStr(StringTable.DecodeAt1178Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.boq))
                elm_iden_var = AppSettings.ReportStyle.boq
            Case CStr(StringTable.DecodeAt3478Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.bor))
                elm_iden_var = AppSettings.ReportStyle.bor
            Case CStr(StringTable.DecodeAt9076Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.bos))
                elm_iden_var = AppSettings.ReportStyle.bos
            Case CStr(StringTable.DecodeAt9012Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.bou))
                elm_iden_var = AppSettings.ReportStyle.bou
            Case CStr(StringTable.DecodeAt7808Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.bot))
                elm_iden_var = AppSettings.ReportStyle.bot
            Case CStr(StringTable.DecodeAt378Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.bov))
                elm_iden_var = AppSettings.ReportStyle.bov
            Case CStr(StringTable.DecodeAt6732Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.bow))
                elm_iden_var = AppSettings.ReportStyle.bow
            Case CStr(StringTable.DecodeAt16078Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.boy))
                elm_iden_var = AppSettings.ReportStyle.boy
            Case CStr(StringTable.DecodeAt8494Len6())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.box))
                elm_iden_var = AppSettings.ReportStyle.box
            Case CStr(StringTable.DecodeAt8486Len8())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.boz))
                elm_iden_var = AppSettings.ReportStyle.boz
            Case CStr(StringTable.DecodeAt8420Len8())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.ExtraRowsA))
                elm_iden_var = AppSettings.ReportStyle.ExtraRowsA
            Case CStr(StringTable.DecodeAt3494Len8())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.ExtraRowsB))
                elm_iden_var = AppSettings.ReportStyle.ExtraRowsB
            Case CStr(StringTable.DecodeAt11004Len8())
                ReDim elm_iden_var(UBound(AppSettings.ReportStyle.ExtraRowsC))
                elm_iden_var = AppSettings.ReportStyle.ExtraRowsC
        End Select
        ' Index 0 of each row array is never searched.
        For el = 1 To UBound(elm_iden_var)
            If elm_iden_var(el).Text1 = elm_var_indicador AndAlso elm_iden_var(el).Text2 = elm_var_TypeImages Then
                var_atr_respues = elm_iden_var(el).Text3
                Exit For
            End If
        Next
        Return var_atr_respues
    End Function

    ''' <summary>
    ''' Splits a small number into a row and column. First it removes one character at the first
    ''' occurrence of each of two tokens, then it parses the rest. For example, 5 gives (5, 5), 23
    ''' gives (2, 3) and 125 gives (12, 5), while 0, 1, 10, negative numbers and unparsable text all
    ''' give (0, 0).
    ''' </summary>
    Friend Shared Sub ParseRange(ByVal vd_cor_dataC As String, ByRef fil_aux As Integer, ByRef col_aux As Integer)
        If vd_cor_dataC.Contains(CStr(StringTable.DecodeAt0Len2())) Then
            vd_cor_dataC = vd_cor_dataC.Remove(vd_cor_dataC.IndexOf(CStr(StringTable.DecodeAt0Len2())), 1)
        End If
        If vd_cor_dataC.Contains(CStr(StringTable.DecodeAt200Len2())) Then
            vd_cor_dataC = vd_cor_dataC.Remove(vd_cor_dataC.IndexOf(CStr(StringTable.DecodeAt200Len2())), 1)
        End If
        Dim ik_good As Integer
        Dim blow1 As Integer
        Dim blow2 As Integer
        ' On failure TryParse leaves ik_good at 0, which falls through to the (0, 0) result.
        Integer.TryParse(vd_cor_dataC, ik_good)
        If ik_good = 2 Or ik_good = 3 Or ik_good = 4 Or ik_good = 5 Or ik_good = 6 Or ik_good = 7 Or ik_good = 8 Or ik_good = 9 Then
            fil_aux = ik_good
            col_aux = ik_good
        Else
            If ik_good > 10 Then
                ' Example: ik_good = 47 gives Floor(4.7) * 10 = 40, so blow1 = 7 and fil_aux = 40
                ' / 10 = 4.
                blow2 = CInt(Math.Floor(ik_good / 10) * 10)
                blow1 = ik_good - blow2
                fil_aux = CInt(blow2 / 10)
                col_aux = blow1
            Else
                fil_aux = 0
                col_aux = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the characters that equal one of the eleven listed tokens, joins them in their
    ''' original order, and parses the result with Double.TryParse under the current culture. It
    ''' returns 0 when nothing is kept or parsing fails; a Nothing argument throws at xmr.Length.
    ''' </summary>
    Private Function ParseNumber(ByVal xmr As String) As Double
        Dim avc As Double = 0.0F
        Dim avca As String = ""
        For bbr = 0 To xmr.Length - 1
            If xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt32Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt44Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt56Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt36Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt60Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt98Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt110Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt122Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt8086Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt786Len2()) Or xmr.Substring(bbr, 1) = CStr(StringTable.DecodeAt242Len2()) Then
                avca = avca + xmr.Substring(bbr, 1)
            End If
        Next
        Double.TryParse(avca, avc)
        Return avc
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match of the whole string against twenty keys; any other input returns
    ''' an empty string. ClassifySuffix repeats this table, so the two must be changed together.
    ''' </summary>
    Private Function MapSymbol(ByVal rvn As String) As String
        Dim xnz As String = ""
        Select Case rvn
            Case CStr(StringTable.DecodeAt150Len2())
                xnz = CStr(StringTable.DecodeAt6340Len10())
            Case CStr(StringTable.DecodeAt152Len2())
                xnz = CStr(StringTable.DecodeAt7386Len12())
            Case CStr(StringTable.DecodeAt4Len2())
                xnz = CStr(StringTable.DecodeAt780Len10())
            Case CStr(StringTable.DecodeAt20Len2())
                xnz = CStr(StringTable.DecodeAt534Len10())
            Case CStr(StringTable.DecodeAt132Len2())
                xnz = CStr(StringTable.DecodeAt330Len12())
            Case CStr(StringTable.DecodeAt370Len2())
                xnz = CStr(StringTable.DecodeAt7610Len12())
            Case CStr(StringTable.DecodeAt156Len2())
                xnz = CStr(StringTable.DecodeAt16902Len12())
            Case CStr(StringTable.DecodeAt158Len2())
                xnz = CStr(StringTable.DecodeAt14612Len12())
            Case CStr(StringTable.DecodeAt134Len2())
                xnz = CStr(StringTable.DecodeAt14632Len10())
            Case CStr(StringTable.DecodeAt3728Len2())
                xnz = CStr(StringTable.DecodeAt14564Len12())
            Case CStr(StringTable.DecodeAt130Len2())
                xnz = CStr(StringTable.DecodeAt9268Len10())
            Case CStr(StringTable.DecodeAt618Len2())
                xnz = CStr(StringTable.DecodeAt10484Len8())
            Case CStr(StringTable.DecodeAt228Len2())
                xnz = CStr(StringTable.DecodeAt10754Len10())
            Case CStr(StringTable.DecodeAt1002Len2())
                xnz = CStr(StringTable.DecodeAt10026Len6())
            Case CStr(StringTable.DecodeAt386Len2())
                xnz = CStr(StringTable.DecodeAt10286Len6())
            Case CStr(StringTable.DecodeAt266Len2())
                xnz = CStr(StringTable.DecodeAt10860Len10())
            Case CStr(StringTable.DecodeAt12714Len2())
                xnz = CStr(StringTable.DecodeAt14424Len10())
            Case CStr(StringTable.DecodeAt26Len2())
                xnz = CStr(StringTable.DecodeAt14340Len8())
            Case CStr(StringTable.DecodeAt610Len2())
                xnz = CStr(StringTable.DecodeAt14308Len8())
            Case CStr(StringTable.DecodeAt2142Len2())
                xnz = CStr(StringTable.DecodeAt9032Len8())
        End Select
        Return xnz
    End Function

    ''' <summary>
    ''' gmr2 starts at a default token. The If chain then tests containment in a fixed order, and
    ''' the first token found sets both xnz and gmr2, so reordering the tests changes the result for
    ''' inputs that contain several tokens.
    ''' </summary>
    Private Function ClassifySuffix(ByVal gmr1 As String, ByRef gmr2 As String) As String
        Dim xnz As String = ""
        gmr2 = CStr(StringTable.DecodeAt20Len2())
        If gmr1.Contains(CStr(StringTable.DecodeAt10924Len6())) Then
            xnz = CStr(StringTable.DecodeAt10860Len10())
            gmr2 = CStr(StringTable.DecodeAt10924Len6())
        ElseIf gmr1.Contains(CStr(StringTable.DecodeAt10776Len4())) Then
            xnz = CStr(StringTable.DecodeAt10754Len10())
            gmr2 = CStr(StringTable.DecodeAt10776Len4())
        ElseIf gmr1.Contains(CStr(StringTable.DecodeAt10504Len4())) Then
            xnz = CStr(StringTable.DecodeAt10484Len8())
            gmr2 = CStr(StringTable.DecodeAt10504Len4())
        ElseIf gmr1.Contains(CStr(StringTable.DecodeAt10286Len4())) Then
            xnz = CStr(StringTable.DecodeAt10286Len6())
            gmr2 = CStr(StringTable.DecodeAt10286Len4())
        ElseIf gmr1.Contains(CStr(StringTable.DecodeAt158Len2())) Then
            xnz = CStr(StringTable.DecodeAt10860Len10())
            gmr2 = CStr(StringTable.DecodeAt158Len2())
        ElseIf gmr1.Contains(CStr(StringTable.DecodeAt130Len2())) Then
            xnz = CStr(StringTable.DecodeAt10754Len10())
            gmr2 = CStr(StringTable.DecodeAt130Len2())
        ElseIf gmr1.Contains(CStr(StringTable.DecodeAt0Len2())) Then
            xnz = CStr(StringTable.DecodeAt10026Len6())
            gmr2 = CStr(StringTable.DecodeAt0Len2())
        ElseIf gmr1.Contains(CStr(StringTable.DecodeAt216Len2())) Then
            xnz = CStr(StringTable.DecodeAt10484Len8())
            gmr2 = CStr(StringTable.DecodeAt216Len2())
        End If
        ' An exact whole-string match on this table replaces the xnz value from the containment
        ' chain but leaves gmr2 as that chain set it.
        Select Case gmr1
            Case CStr(StringTable.DecodeAt150Len2())
                xnz = CStr(StringTable.DecodeAt6340Len10())
            Case CStr(StringTable.DecodeAt152Len2())
                xnz = CStr(StringTable.DecodeAt7386Len12())
            Case CStr(StringTable.DecodeAt4Len2())
                xnz = CStr(StringTable.DecodeAt780Len10())
            Case CStr(StringTable.DecodeAt20Len2())
                xnz = CStr(StringTable.DecodeAt534Len10())
            Case CStr(StringTable.DecodeAt132Len2())
                xnz = CStr(StringTable.DecodeAt330Len12())
            Case CStr(StringTable.DecodeAt370Len2())
                xnz = CStr(StringTable.DecodeAt7610Len12())
            Case CStr(StringTable.DecodeAt156Len2())
                xnz = CStr(StringTable.DecodeAt16902Len12())
            Case CStr(StringTable.DecodeAt158Len2())
                xnz = CStr(StringTable.DecodeAt14612Len12())
            Case CStr(StringTable.DecodeAt134Len2())
                xnz = CStr(StringTable.DecodeAt14632Len10())
            Case CStr(StringTable.DecodeAt3728Len2())
                xnz = CStr(StringTable.DecodeAt14564Len12())
            Case CStr(StringTable.DecodeAt130Len2())
                xnz = CStr(StringTable.DecodeAt9268Len10())
            Case CStr(StringTable.DecodeAt618Len2())
                xnz = CStr(StringTable.DecodeAt10484Len8())
            Case CStr(StringTable.DecodeAt228Len2())
                xnz = CStr(StringTable.DecodeAt10754Len10())
            Case CStr(StringTable.DecodeAt1002Len2())
                xnz = CStr(StringTable.DecodeAt10026Len6())
            Case CStr(StringTable.DecodeAt386Len2())
                xnz = CStr(StringTable.DecodeAt10286Len6())
            Case CStr(StringTable.DecodeAt266Len2())
                xnz = CStr(StringTable.DecodeAt10860Len10())
            Case CStr(StringTable.DecodeAt12714Len2())
                xnz = CStr(StringTable.DecodeAt14424Len10())
            Case CStr(StringTable.DecodeAt26Len2())
                xnz = CStr(StringTable.DecodeAt14340Len8())
            Case CStr(StringTable.DecodeAt610Len2())
                xnz = CStr(StringTable.DecodeAt14308Len8())
            Case CStr(StringTable.DecodeAt2142Len2())
                xnz = CStr(StringTable.DecodeAt9032Len8())
        End Select
        Return xnz
    End Function

    ''' <summary>
    ''' gmr2 is classified first, and only an empty result falls back to mapping gmr1. The suffix
    ''' returned through sufijo is discarded.
    ''' </summary>
    Private Function ResolveLabel(ByVal gmr1 As String, ByVal gmr2 As String) As String
        Dim xnz As String = ""
        Dim sufijo As String = ""
        xnz = ClassifySuffix(gmr2, sufijo)
        If xnz = "" Then
            xnz = MapSymbol(gmr1)
        End If
        Return xnz
    End Function

    Private Sub HandleClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Function InitializeData() As Boolean
        ' ReDim without Preserve discards existing sections and leaves indexes 0 to bsg + 1, that
        ' is bsg + 2 entries, before the two setup calls run in this order; the function returns
        ' True on every call.
        ReDim ProjectState.SectionArray(ProjectState.bsg + 1)
        TryRegisterLayout()
        TryApplyFrame()
        Return True
    End Function

    Private Function IsLoaded() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' lado 1 reads from aby.abs and lado 0 from aby.abr; campo picks one of twelve fields using
    ''' the same codes in both branches. Any other lado or campo returns an empty string, and
    ''' seccion must lie within the bounds set by InitializeData.
    ''' </summary>
    Private Function GetFieldText(ByVal seccion As Integer, ByVal campo As String, ByVal lado As Integer) As String
        Dim xnz As String = ""
        If lado = 1 Then
            If campo = CStr(StringTable.DecodeAt14916Len4()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abh
            ElseIf campo = CStr(StringTable.DecodeAt2720Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abi
            ElseIf campo = CStr(StringTable.DecodeAt14920Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abj
            ElseIf campo = CStr(StringTable.DecodeAt14888Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abk
            ElseIf campo = CStr(StringTable.DecodeAt14868Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abl
            ElseIf campo = CStr(StringTable.DecodeAt14858Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abm
            ElseIf campo = CStr(StringTable.DecodeAt14836Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abn
            ElseIf campo = CStr(StringTable.DecodeAt7612Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abo
            ElseIf campo = CStr(StringTable.DecodeAt14712Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abp
            ElseIf campo = CStr(StringTable.DecodeAt14664Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.abq
            ElseIf campo = CStr(StringTable.DecodeAt14642Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.Field11
            ElseIf campo = CStr(StringTable.DecodeAt14598Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abs.Field12
            End If
        ElseIf lado = 0 Then
            If campo = CStr(StringTable.DecodeAt14916Len4()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abh
            ElseIf campo = CStr(StringTable.DecodeAt2720Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abi
            ElseIf campo = CStr(StringTable.DecodeAt14920Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abj
            ElseIf campo = CStr(StringTable.DecodeAt14888Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abk
            ElseIf campo = CStr(StringTable.DecodeAt14868Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abl
            ElseIf campo = CStr(StringTable.DecodeAt14858Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abm
            ElseIf campo = CStr(StringTable.DecodeAt14836Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abn
            ElseIf campo = CStr(StringTable.DecodeAt7612Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abo
            ElseIf campo = CStr(StringTable.DecodeAt14712Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abp
            ElseIf campo = CStr(StringTable.DecodeAt14664Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.abq
            ElseIf campo = CStr(StringTable.DecodeAt14642Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.Field11
            ElseIf campo = CStr(StringTable.DecodeAt14598Len6()) Then
                xnz = ProjectState.SectionArray(seccion).aby.abr.Field12
            End If
        End If
        Return xnz
    End Function

End Class
End Namespace
