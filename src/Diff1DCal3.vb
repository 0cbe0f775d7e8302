' Solves one-dimensional diffusion of concentration through a stack of layers, each with its own
' mesh count, length and concentration-dependent diffusivity table, and writes the results to a
' text file while the form shows progress. On load the form writes a header and sizes the
' per-layer and per-node arrays. For a steady state it then assembles and solves one tridiagonal
' system. Otherwise it marches in time with equal implicit and explicit halves, re-assembling and
' re-solving up to ten times per step because diffusivity depends on the unknown concentrations.
' Assembly routines fill the three-column band matrix Tk and right-hand side Tf row by row;
' Solver1 and Solver2 then eliminate and back-substitute in place, leaving the solution in Tf. Tu
' holds the current iterate, TUx and ConcLBx the state at the start of the step, and ConcSurf and
' ConcLB the surface and interface values read by the next assembly.
Option Strict Off

Public Class Diff1DCal3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result file writer; opened by ResFile1U, written by every result routine, and closed at the
    ''' end of the load handler or when Solver1 meets a zero pivot.
    ''' </summary>
    Dim SwK As System.IO.StreamWriter
    '   計算経過表示変数
    Dim Fw1, Fw2 As Single
    ''' <summary>
    ''' Upper bound for the time step: the smallest Dx² / (largest tabulated diffusivity) over all
    ''' layers, applied only when KindDtimeU &gt; 0.
    ''' </summary>
    Dim DtimeU As Single
    '   濃度最低・最高データ用
    Dim KConcRange(2) As Integer
    ''' <summary>
    ''' Layer number of the lowest (1) and highest (2) concentration.
    ''' </summary>
    Dim LConcRange(2) As Integer
    ''' <summary>
    ''' Interface concentrations at the start of the current time step, indexed by the upper layer
    ''' of each interface and copied from ConcLB before each new step.
    ''' </summary>
    Dim ConcLBx() As Single
    ''' <summary>
    ''' Lowest (1) and highest (2) concentration written so far.
    ''' </summary>
    Dim ConcRange(2) As Single
    '   計算用変数
    Dim DxL() As Double
    ''' <summary>
    ''' Square of DxL per layer; the row coefficients divide diffusivity by it.
    ''' </summary>
    Dim Dx2L() As Double
    ''' <summary>
    ''' Simulation time at which the lowest (1) and highest (2) concentration occurred.
    ''' </summary>
    Dim TConcRange(2) As Single
    '   機能処理用変数
    Dim Tf() As Double
    ''' <summary>
    ''' Band matrix with one row per node: column 1 couples to the previous node, column 2 is the
    ''' diagonal and column 3 couples to the next node.
    ''' </summary>
    Dim Tk(,) As Double
    ''' <summary>
    ''' Node concentrations at the start of the current time step; the explicit half of each row and
    ''' the storage term TUx/Dtime read these.
    ''' </summary>
    Dim TUx() As Double

    ''' <summary>
    ''' Adds the row for the first node kb of layer i (i ≥ 2), whose left face is the interface with
    ''' layer i-1. The interface value is taken as the D/Δx weighted mean of node kb-1 and node kb.
    ''' The half-cell term 2·(C_int - u_kb) therefore splits into a coupling to kb-1 in column 1 and
    ''' an extra diagonal share. The explicit half uses the stored step-start interface value
    ''' ConcLBx(i).
    ''' </summary>
    Private Sub BetLayer1(ByVal i As Integer, ByVal kb As Integer)

        '   層間：濃度を与える境界、最初の行
        '   隣接メッシュ計算

        Dim km, mp, mm As Integer
        Dim difp, difm2, difmb1, difmb2 As Double
        Dim concs, concp As Double
        Dim dconc1, dconc2, rhs As Double

        ' Diffusivity for the implicit half comes from the current iterate Tu, for the explicit
        ' half from the step-start value TUx, both with the material of layer i.
        concs = Tu(kb)
        mp = NumMat(i)
        StateCalc(mp, concs, difp)
        concs = TUx(kb)
        StateCalc(mp, concs, difmb2)
        ' Diffusivity of the neighbouring node across the interface, in layer i-1, which becomes
        ' its weight in the interface mean.
        concp = Tu(kb - 1)
        km = i - 1
        mm = NumMat(km)
        StateCalc(mm, concp, difm2)
        '   拡散係数の算定
        If difp = 0.0# Then
            concs = 0.25# * (ConcLB(i) + 2.0# * Tu(kb) + Tu(kb + 1))
            StateCalc(mp, concs, difp)
        End If
        If difmb2 = 0.0# Then
            concs = 0.25# * (ConcLBx(i) + 2.0# * TUx(kb) + TUx(kb + 1))
            StateCalc(mp, concs, difmb2)
        End If
        '   行列表示
        dconc1 = difp / (2.0# * Dx2L(i))
        dconc2 = difmb2 / (2.0# * Dx2L(i))
        rhs = TUx(kb) / Dtime
        '   蓄積項での拡散境界の取扱いは未考慮
        difmb1 = difm2 / DxL(km)
        difp = difp / DxL(i)
        concs = difmb1 + difp
        ' The row stands for dconc1·(u(kb+1) - 3·u(kb) + 2·C_int) - u(kb)/Dtime; replacing C_int
        ' by its weighted mean gives these two entries. When both weights are zero only the fixed
        ' diagonal terms are kept.
        If concs <> 0.0# Then
            Tk(kb, 1) = Tk(kb, 1) + 2.0# * dconc1 * difmb1 / concs
            Tk(kb, 2) = Tk(kb, 2) - 3.0# * dconc1 - 1 / Dtime + 2.0# * dconc1 * difp / concs
        Else
            Tk(kb, 2) = Tk(kb, 2) - 3.0# * dconc1 - 1 / Dtime
        End If
        Tk(kb, 3) = Tk(kb, 3) + dconc1
        '   熱流束の算定
        concs = dconc2 * (TUx(kb + 1) - 3.0# * TUx(kb) + 2.0# * ConcLBx(i))
        Tf(kb) = Tf(kb) - rhs - concs

    End Sub


    ''' <summary>
    ''' Steady version of the interface row: diffusivities are the first table entry
    ''' DiffMat(material, 0), with no concentration dependence and no storage term, and the
    ''' coefficient is the full D/Δx² rather than half. Layer i-1's D/Δx weights the neighbour and
    ''' layer i's weights the node.
    ''' </summary>
    Private Sub BetLayer1S(ByVal i As Integer, ByVal kb As Integer)

        '   層間：濃度を与える境界、最初の行
        '   隣接メッシュ計算

        Dim km, mp, mm As Integer
        Dim difp, difm2, difmb1, difmb2 As Double
        Dim dconc1 As Double

        mp = NumMat(i)
        difp = DiffMat(mp, 0) / Dx2L(i)
        km = i - 1
        mm = NumMat(km)
        difm2 = DiffMat(mm, 0) / DxL(km)
        difmb2 = DiffMat(mp, 0) / DxL(i)
        '   行列表示
        dconc1 = difp
        '   蓄積項での拡散境界の取扱いは未考慮
        difmb1 = difm2
        difp = difmb2
        ' The sum of the two D/Δx weights divides both entries, so it must not be zero.
        Tk(kb, 1) = Tk(kb, 1) + 2.0# * dconc1 * difmb1 / (difmb1 + difp)
        Tk(kb, 2) = Tk(kb, 2) - 3.0# * dconc1 + 2.0# * dconc1 * difp / (difmb1 + difp)
        Tk(kb, 3) = Tk(kb, 3) + dconc1

    End Sub


    ''' <summary>
    ''' Mirror of BetLayer1 for the last node kb of layer i (i &lt; NL). The interface is on the
    ''' right, shared with layer i+1, so the weighted coupling goes to column 3 and the plain dconc1
    ''' to column 1. The explicit half reads ConcLBx(i+1), the interface value indexed by the upper
    ''' layer.
    ''' </summary>
    Private Sub BetLayer2(ByVal i As Integer, ByVal kb As Integer)

        '   層間：濃度を与える境界、最後の行

        Dim kp, mp, mm As Integer
        Dim difm, difp, difp2, difmb1, difmb2 As Double
        Dim concs, concp As Double
        Dim dconc1, dconc2, rhs As Double

        concs = Tu(kb)
        mp = NumMat(i)
        StateCalc(mp, concs, difm)
        concs = TUx(kb)
        StateCalc(mp, concs, difmb2)
        concp = Tu(kb + 1)
        kp = i + 1
        mm = NumMat(kp)
        ' Diffusivity of the first node of layer i+1, its weight in the interface mean.
        StateCalc(mm, concp, difp2)
        '   拡散係数の算定
        If difm = 0.0# Then
            ' Fallback half-cell mean on this side: interface value of layer i+1, twice the node
            ' and node kb-1.
            concs = 0.25# * (ConcLB(kp) + 2.0# * Tu(kb) + Tu(kb - 1))
            StateCalc(mp, concs, difm)
        End If
        If difmb2 = 0.0# Then
            concs = 0.25# * (ConcLBx(kp) + 2.0# * TUx(kb) + TUx(kb - 1))
            StateCalc(mp, concs, difmb2)
        End If
        '   行列表示
        dconc1 = difm / (2.0# * Dx2L(i))
        dconc2 = difmb2 / (2.0# * Dx2L(i))
        rhs = TUx(kb) / Dtime
        '   蓄積項での拡散境界の取扱いは未考慮
        difmb1 = difp2 / DxL(kp)
        difp = difm / DxL(i)
        concs = difmb1 + difp
        If concs <> 0.0# Then
            Tk(kb, 3) = Tk(kb, 3) + 2.0# * dconc1 * difmb1 / concs
            Tk(kb, 2) = Tk(kb, 2) - 3.0# * dconc1 - 1 / Dtime + 2.0# * dconc1 * difp / concs
        Else
            Tk(kb, 2) = Tk(kb, 2) - 3.0# * dconc1 - 1 / Dtime
        End If
        Tk(kb, 1) = Tk(kb, 1) + dconc1
        '   熱流束の算定
        concs = dconc2 * (TUx(kb - 1) - 3.0# * TUx(kb) + 2.0# * ConcLBx(kp))
        Tf(kb) = Tf(kb) - rhs - concs

    End Sub


    ''' <summary>
    ''' Steady counterpart of BetLayer2 with first-table diffusivities and full D/Δx² coefficients;
    ''' the sum of the two weights again divides without a zero test.
    ''' </summary>
    Private Sub BetLayer2S(ByVal i As Integer, ByVal kb As Integer)

        '   層間：濃度を与える境界、最後の行

        Dim kp, mp, mm As Integer
        Dim difm, difp, difp2, difmb1, difmb2 As Double
        Dim dconc1 As Double

        mp = NumMat(i)
        difm = DiffMat(mp, 0) / Dx2L(i)
        kp = i + 1
        mm = NumMat(kp)
        difp2 = DiffMat(mm, 0) / DxL(kp)
        difmb2 = DiffMat(mp, 0) / DxL(i)
        '   行列表示
        dconc1 = difm
        '   蓄積項での拡散境界の取扱いは未考慮
        difmb1 = difp2
        difp = difmb2
        Tk(kb, 3) = Tk(kb, 3) + 2.0# * dconc1 * difmb1 / (difmb1 + difp)
        Tk(kb, 2) = Tk(kb, 2) - 3.0# * dconc1 + 2.0# * dconc1 * difp / (difmb1 + difp)
        Tk(kb, 1) = Tk(kb, 1) + dconc1

    End Sub


    ''' <summary>
    ''' Adds the row for node 1, whose left face is the outer boundary, using the kind and data of
    ''' step istep: 0 no flux, 1 given concentration, 2 mixed exchange with an outer concentration,
    ''' 3 given flux. The face lies Δx/2 from the node, hence the -3 and 2 weights on a face value.
    ''' The explicit half reads ConcSurf(1), the surface value BoundCalc left after the previous
    ''' step.
    ''' </summary>
    Private Sub Bound1Cal(ByVal istep As Integer)

        '   下部境界面がある場合のメッシュ計算

        Dim mp, kb As Integer
        Dim difp, atd2, difmb1, difmb2, difm1 As Double
        Dim concp, concs, concmb, dconc1, dconc2, rhs As Double

        '   タイムステップ開始時の濃度と拡散係数
        concp = Tu(1)
        mp = NumMat(1)
        StateCalc(mp, concp, difp)
        '   現ステップでの濃度と拡散係数
        concmb = TUx(1)
        StateCalc(mp, concmb, difmb2)
        '   拡散係数の陰解法時の再計算
        If difp = 0.0# Then
            Select Case KindBoundL(istep)
                Case 0
                    concs = 0.5# * (Tu(2) + concp)
                '   濃度が規定
                Case 1
                    concs = 0.25# * (BoundDataL(istep, 1) + 2.0# * concp + Tu(2))
                '   混合型
                Case 2
                    concs = 0.5# * (BoundDataL(istep, 1) + concp)
                    ' kb is only a pass counter here.
                    For kb = 1 To 2
                        StateCalc(mp, concs, difp)
                        atd2 = 2.0# * difp / DxL(1)
                        difmb1 = BoundDataL(istep, 2) * BoundDataL(istep, 1) + atd2 * concp
                        difm1 = BoundDataL(istep, 2) + atd2
                        If difm1 <> 0.0# Then
                            concs = difmb1 / difm1
                        Else
                            concs = 0.5# * (BoundDataL(istep, 1) + concp)
                        End If
                    Next
                    concs = 0.25# * (concs + 2.0# * concp + Tu(2))
                '   流束が規定
                Case 3
                    concs = 0.5# * (Tu(2) + concp)
            End Select
            StateCalc(mp, concs, difp)
        End If
        '   拡散係数の陰解法時の再計算
        If difmb2 = 0.0# Then
            Select Case KindBoundL(istep)
                Case 0
                    concs = 0.5# * (TUx(2) + concmb)
                '   濃度が規定
                Case 1
                    concs = 0.25# * (BoundDataL(istep, 1) + 2.0# * concmb + TUx(2))
                '   混合型
                Case 2
                    concs = 0.5# * (BoundDataL(istep, 1) + concmb)
                    For kb = 1 To 2
                        StateCalc(mp, concs, difmb2)
                        atd2 = 2.0# * difmb2 / DxL(1)
                        difmb1 = BoundDataL(istep, 2) * BoundDataL(istep, 1) + atd2 * concmb
                        difm1 = BoundDataL(istep, 2) + atd2
                        If difm1 <> 0.0# Then
                            concs = difmb1 / difm1
                        Else
                            concs = 0.5# * (BoundDataL(istep, 1) + concmb)
                        End If
                    Next
                    concs = 0.25# * (concs + 2.0# * concmb + TUx(2))
                '   流束が規定
                Case 3
                    concs = 0.5# * (TUx(2) + concmb)
            End Select
            StateCalc(mp, concs, difmb2)
        End If
        '   行列表示
        dconc1 = difp / (2.0# * Dx2L(1))
        dconc2 = difmb2 / (2.0# * Dx2L(1))
        rhs = TUx(1) / Dtime
        ' Explicit half for kinds 1 to 3, taking the previous surface value as the face value;
        ' kind 0 uses a plain difference instead.
        concs = dconc2 * (TUx(2) - 3.0# * TUx(1) + 2.0# * ConcSurf(1))
        Tk(1, 3) = Tk(1, 3) + dconc1
        Select Case KindBoundL(istep)
            Case 0
                ' No flux: the face term vanishes, leaving dconc1·(u2 - u1) in each half.
                Tk(1, 2) = Tk(1, 2) - dconc1 - 1 / Dtime
                Tf(1) = Tf(1) - rhs - dconc2 * (TUx(2) - TUx(1))
            '   濃度が規定
            Case 1
                ' Given concentration: the face value is known, so 2·dconc1·C moves to the
                ' right-hand side.
                Tk(1, 2) = Tk(1, 2) - 3.0# * dconc1 - 1 / Dtime
                dconc2 = 2.0# * dconc1 * BoundDataL(istep, 1)
                Tf(1) = Tf(1) - rhs - concs - dconc2
            '   混合型
            Case 2
                ' Mixed kind: the surface formula is substituted into the face term. Example: h =
                ' 1 and 2D/Δx = 2 add 2·dconc1·2/3 to the diagonal and put 2·dconc1·C_out/3 on the
                ' right-hand side.
                dconc2 = 2.0# * difp / DxL(1)
                difmb1 = BoundDataL(istep, 2) + dconc2
                If difmb1 <> 0.0# Then
                    Tk(1, 2) = Tk(1, 2) - 3.0# * dconc1 - 1 / Dtime + 2.0# * dconc1 * dconc2 / difmb1
                    dconc2 = 2.0# * dconc1 * BoundDataL(istep, 2) * BoundDataL(istep, 1) / difmb1
                Else
                    Tk(1, 2) = Tk(1, 2) - 3.0# * dconc1 - 1 / Dtime
                    dconc2 = 0.0#
                End If
                Tf(1) = Tf(1) - rhs - concs - dconc2
            '   流束が規定
            Case 3
                ' Given flux: half the flux per Δx, flux/(2Δx), goes into the right-hand side, or
                ' the whole flux/Δx when difmb2 is still zero after the fallback.
                Tk(1, 2) = Tk(1, 2) - dconc1 - 1 / Dtime
                dconc2 = BoundDataL(istep, 1) / (2.0# * DxL(1))
                If difmb2 = 0.0# Then dconc2 = 2.0# * dconc2
                Tf(1) = Tf(1) - rhs - concs + dconc2
        End Select

    End Sub

    ''' <summary>
    ''' Steady row for node 1, using only the boundary kind and data of step 1 and DiffMat(material,
    ''' 0). The flux kind adds the full flux/Δx, matching the full D/Δx² scale of the steady rows.
    ''' </summary>
    Private Sub Bound1CalS()

        '   下部境界面がある場合のメッシュ計算

        Dim mp As Integer
        Dim difp, difmb2 As Double
        Dim dconc1 As Double

        mp = NumMat(1)
        difp = DiffMat(mp, 0) / Dx2L(1)
        Tk(1, 3) = Tk(1, 3) + difp
        Select Case KindBoundL(1)
            Case 0
                Tk(1, 2) = Tk(1, 2) - difp
            '   濃度が規定
            Case 1
                Tk(1, 2) = Tk(1, 2) - 3.0# * difp
                dconc1 = 2.0# * difp * BoundDataL(1, 1)
                Tf(1) = Tf(1) - dconc1
            '   混合型
            Case 2
                dconc1 = 2.0# * DiffMat(mp, 0) / DxL(1)
                difmb2 = BoundDataL(1, 2) + dconc1
                ' The mixed kind divides by h + 2D/Δx without a zero test, so that sum must be
                ' non-zero.
                Tk(1, 2) = Tk(1, 2) - 3.0# * difp + 2.0# * difp * dconc1 / difmb2
                dconc1 = 2.0# * difp * BoundDataL(1, 2) * BoundDataL(1, 1) / difmb2
                Tf(1) = Tf(1) - dconc1
            '   流束が規定
            Case 3
                Tk(1, 2) = Tk(1, 2) - difp
                dconc1 = BoundDataL(1, 1) / DxL(1)
                Tf(1) = Tf(1) + dconc1
        End Select

    End Sub

    ''' <summary>
    ''' Mirror of Bound1Cal for the last node Nall, using KindBoundR, BoundDataR, the mesh width of
    ''' layer NL and ConcSurf(2). The face lies to the right, so the plain coupling goes to column 1
    ''' and node Nall-1 takes the place of node 2.
    ''' </summary>
    Private Sub Bound2Cal(ByVal istep As Integer)

        '   上部境界面がある場合のメッシュ計算

        Dim mp, kb As Integer
        Dim difp, atd2, difmb1, difmb2, difm1 As Double
        Dim concp, concs, concmb, dconc1, dconc2, rhs As Double

        concp = Tu(Nall)
        mp = NumMat(NL)
        StateCalc(mp, concp, difp)
        concmb = TUx(Nall)
        StateCalc(mp, concmb, difmb2)
        '   拡散係数の陰解法時の再計算
        If difp = 0.0# Then
            Select Case KindBoundR(istep)
                Case 0
                    concs = 0.5# * (Tu(Nall - 1) + concp)
                '   濃度が規定
                Case 1
                    concs = 0.25# * (BoundDataR(istep, 1) + 2.0# * concp + Tu(Nall - 1))
                '   混合型
                Case 2
                    concs = 0.5# * (BoundDataR(istep, 1) + concp)
                    For kb = 1 To 2
                        StateCalc(mp, concs, difp)
                        atd2 = 2.0# * difp / DxL(NL)
                        difmb1 = BoundDataR(istep, 2) * BoundDataR(istep, 1) + atd2 * concp
                        difm1 = BoundDataR(istep, 2) + atd2
                        If difm1 <> 0.0# Then
                            concs = difmb1 / difm1
                        Else
                            concs = 0.5# * (BoundDataR(istep, 1) + concp)
                        End If
                    Next
                    concs = 0.25# * (concs + 2.0# * concp + Tu(Nall - 1))
                '   流束が規定
                Case 3
                    concs = 0.5# * (Tu(Nall - 1) + concp)
            End Select
            StateCalc(mp, concs, difp)
        End If
        '   拡散係数の陰解法時の再計算
        If difmb2 = 0.0# Then
            Select Case KindBoundR(istep)
                Case 0
                    concs = 0.5# * (TUx(Nall - 1) + concmb)
                '   濃度が規定
                Case 1
                    concs = 0.25# * (BoundDataR(istep, 1) + 2.0# * concmb + TUx(Nall - 1))
                '   混合型
                Case 2
                    concs = 0.5# * (BoundDataR(istep, 1) + concmb)
                    For kb = 1 To 2
                        StateCalc(mp, concs, difmb2)
                        atd2 = 2.0# * difmb2 / DxL(NL)
                        difmb1 = BoundDataR(istep, 2) * BoundDataR(istep, 1) + atd2 * concmb
                        difm1 = BoundDataR(istep, 2) + atd2
                        If difm1 <> 0.0# Then
                            concs = difmb1 / difm1
                        Else
                            concs = 0.5# * (BoundDataR(istep, 1) + concmb)
                        End If
                    Next
                    concs = 0.25# * (concs + 2.0# * concmb + TUx(Nall - 1))
                '   流束が規定
                Case 3
                    concs = 0.5# * (TUx(Nall - 1) + concmb)
            End Select
            StateCalc(mp, concs, difmb2)
        End If
        '   行列表示
        dconc1 = difp / (2.0# * Dx2L(NL))
        dconc2 = difmb2 / (2.0# * Dx2L(NL))
        rhs = TUx(Nall) / Dtime
        concs = dconc2 * (TUx(Nall - 1) - 3.0# * TUx(Nall) + 2.0# * ConcSurf(2))
        Tk(Nall, 1) = Tk(Nall, 1) + dconc1
        Select Case KindBoundR(istep)
            Case 0
                Tk(Nall, 2) = Tk(Nall, 2) - dconc1 - 1 / Dtime
                Tf(Nall) = Tf(Nall) - rhs - dconc2 * (TUx(Nall - 1) - TUx(Nall))
            '   濃度が規定
            Case 1
                Tk(Nall, 2) = Tk(Nall, 2) - 3.0# * dconc1 - 1 / Dtime
                dconc2 = 2.0# * dconc1 * BoundDataR(istep, 1)
                Tf(Nall) = Tf(Nall) - rhs - concs - dconc2
            '   混合型
            Case 2
                dconc2 = 2.0# * difp / DxL(NL)
                difmb1 = BoundDataR(istep, 2) + dconc2
                If difmb1 <> 0.0# Then
                    Tk(Nall, 2) = Tk(Nall, 2) - 3.0# * dconc1 - 1 / Dtime + 2.0# * dconc1 * dconc2 / difmb1
                    dconc2 = 2.0# * dconc1 * BoundDataR(istep, 2) * BoundDataR(istep, 1) / difmb1
                Else
                    Tk(Nall, 2) = Tk(Nall, 2) - 3.0# * dconc1 - 1 / Dtime
                    dconc2 = 0.0#
                End If
                Tf(Nall) = Tf(Nall) - rhs - concs - dconc2
            '   流束が規定
            Case 3
                Tk(Nall, 2) = Tk(Nall, 2) - dconc1 - 1 / Dtime
                dconc2 = BoundDataR(istep, 1) / (2.0# * DxL(NL))
                If difmb2 = 0.0# Then dconc2 = 2.0# * dconc2
                Tf(Nall) = Tf(Nall) - rhs - concs + dconc2
        End Select

    End Sub

    ''' <summary>
    ''' Steady counterpart of Bound2Cal with step-1 boundary data and first-table diffusivity.
    ''' </summary>
    Private Sub Bound2CalS()

        '   上部境界面がある場合のメッシュ計算

        Dim mp As Integer
        Dim difp, difmb2 As Double
        Dim dconc2 As Double

        mp = NumMat(NL)
        difp = DiffMat(mp, 0) / Dx2L(NL)
        Tk(Nall, 1) = Tk(Nall, 1) + difp
        Select Case KindBoundR(1)
            Case 0
                Tk(Nall, 2) = Tk(Nall, 2) - difp
            '   濃度が規定
            Case 1
                Tk(Nall, 2) = Tk(Nall, 2) - 3.0# * difp
                dconc2 = 2.0# * difp * BoundDataR(1, 1)
                Tf(Nall) = Tf(Nall) - dconc2
            '   混合型
            Case 2
                dconc2 = 2.0# * DiffMat(mp, 0) / DxL(NL)
                difmb2 = BoundDataR(1, 2) + dconc2
                Tk(Nall, 2) = Tk(Nall, 2) - 3.0# * difp + 2.0# * difp * dconc2 / difmb2
                dconc2 = 2.0# * difp * BoundDataR(1, 2) * BoundDataR(1, 1) / difmb2
                Tf(Nall) = Tf(Nall) - dconc2
            '   流束が規定
            Case 3
                Tk(Nall, 2) = Tk(Nall, 2) - difp
                dconc2 = BoundDataR(1, 1) / DxL(NL)
                Tf(Nall) = Tf(Nall) + dconc2
        End Select

    End Sub

    ''' <summary>
    ''' Recomputes the two surface values with TsurfCalc from the current Tu, using step istep's
    ''' data. It also sets each interface value ConcLB(km), between the last node of layer km-1 and
    ''' the first node of layer km. The load handler calls it after each time step's iterations; the
    ''' next assembly reads the results through ConcSurf and, once copied, ConcLBx.
    ''' </summary>
    Private Sub BoundCalc(ByVal istep As Integer)

        '   境界面の表面濃度および層間濃度を計算する

        Dim kb, km, mp, mm, kmb As Integer
        Dim difp, difm, atd, difmb, dconc, concs, concp, concb As Double

        '   境界面の表面濃度の計算
        For kb = 1 To 2
            TsurfCalc(kb, istep, concs)
            ConcSurf(kb) = concs
        Next
        '   層間濃度の計算
        If NL > 1 Then
            For km = 2 To NL
                kmb = KstartL(km)
                concp = Tu(kmb - 1)
                mm = NumMat(km - 1)
                StateCalc(mm, concp, difm)

                ' The interface value is the mean weighted by D/Δx of each side, which makes the
                ' half-cell fluxes on both sides equal. Example: left D/Δx = 2 with u = 4 and
                ' right D/Δx = 6 with u = 8 give (8 + 48) / 8 = 7.
                difmb = difm / DxL(km - 1)
                concb = Tu(kmb)
                mp = NumMat(km)
                StateCalc(mp, concb, difp)

                dconc = difp / DxL(km)
                atd = difmb + dconc
                If atd <> 0.0# Then
                    ConcLB(km) = (difmb * concp + dconc * concb) / atd
                Else
                    ConcLB(km) = 0.5# * (concp + concb)
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Steady counterpart of BoundCalc: surfaces come from TsurfCalcS with step-1 data, while the
    ''' interface weights still read concentration-dependent diffusivities through StateCalc.
    ''' </summary>
    Private Sub BoundCalcS()

        '   境界面の表面濃度および層間濃度を計算する

        Dim kb, km, mp, mm, kmb As Integer
        Dim difp, difm, atd, difmb, dconc, concs, concp, concb As Double

        '   境界面の表面濃度の計算
        For kb = 1 To 2
            TsurfCalcS(kb, concs)
            ConcSurf(kb) = concs
        Next
        '   層間濃度の計算
        If NL > 1 Then
            For km = 2 To NL
                kmb = KstartL(km)
                concp = Tu(kmb - 1)
                mm = NumMat(km - 1)
                StateCalc(mm, concp, difm)

                difmb = difm / DxL(km - 1)
                concb = Tu(kmb)
                mp = NumMat(km)
                StateCalc(mp, concb, difp)

                dconc = difp / DxL(km)
                atd = difmb + dconc
                If atd <> 0.0# Then
                    ConcLB(km) = (difmb * concp + dconc * concb) / atd
                Else
                    ConcLB(km) = 0.5# * (concp + concb)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Finds the largest change between the newly solved Tf and the previous iterate Tu, so it must
    ''' run before Tf is copied into Tu. icc becomes 1 when that change is at most a tenth of
    ''' DconcMax. Example: DconcMax = 0.5 gives a limit of 0.05, so a largest change of 0.03 reports
    ''' convergence.
    ''' </summary>
    Private Sub ConvCheck(ByRef icc As Integer, ByRef dconc As Single)

        '   タイムステップ終了後の濃度変化量の確認を行う

        Dim k As Integer
        Dim burf, dlimit As Single

        dlimit = 0.1 * DconcMax
        dconc = 0.0
        For k = 1 To Nall
            burf = Math.Abs(Tf(k) - Tu(k))
            If burf > dconc Then dconc = burf
        Next
        If dconc > dlimit Then
            icc = 0
        Else
            icc = 1
        End If

    End Sub


    ''' <summary>
    ''' Writes the two surface values and the right-hand side Tf to Diff1Ddebug1.dat in DirOpen,
    ''' then executes Stop, which breaks into an attached debugger.
    ''' </summary>
    Private Sub Debug1()

        '   [Debug]　拡散解析の係数マトリクスの時刻歴データの出力
        '     係数マトリクス、右辺ベクトル、境界濃度

        Dim FN, k As Integer
        Dim afile, fileout, ast As String
        Dim real1 As Single

        FN = FreeFile()
        fileout = DirOpen & "\Diff1Ddebug1.dat"
        FileOpen(FN, fileout, OpenMode.Output)
        real1 = ConcSurf(1)
        afile = "＜境界番号、表面濃度＞," & "   1," & "  " & Str(real1)
        PrintLine(FN, afile)
        real1 = ConcSurf(2)
        afile = "＜境界番号、表面濃度＞," & "   2," & "  " & Str(real1)
        PrintLine(FN, afile)
        '       行列要素の出力
        ast = "右辺ベクトル"
        WriteLine(FN, ast)
        WriteLine(FN, "行番号、右辺値")
        For k = 1 To Nall
            afile = Str(k)
            real1 = Tf(k)
            afile = afile & ",  " & Str(real1)
            PrintLine(FN, afile)
        Next
        FileClose(FN)
        Stop
    End Sub

    ''' <summary>
    ''' Clears the first mb columns of Tk and all of Tf, then walks every layer's nodes in global
    ''' order and hands each row to the routine for its position. Because the first-node test comes
    ''' before the last-node test, a layer with a single mesh gets only its left-face row.
    ''' </summary>
    Private Sub DifMatrix(ByVal istep As Integer, ByVal mb As Integer)

        '   差分行列マトリクス・右辺ベクトルの作成

        Dim k, mh, k1, m, k2, kb, i As Integer

        '   差分行列マトリクス・右辺ベクトルの初期化
        For k = 1 To Nall
            For mh = 1 To mb
                Tk(k, mh) = 0.0#
            Next
            Tf(k) = 0.0#
        Next
        '   各層のメッシュについて行列計算
        '     下部境界・層間・メッシュ内・上部境界
        For k1 = 1 To NL
            kb = KstartL(k1)
            i = Mesh(k1)
            For k2 = 1 To i
                ' Global row number: KstartL gives the layer's first row and k2 counts within the
                ' layer.
                m = kb + k2 - 1
                If k2 = 1 Then
                    If k1 = 1 Then
                        Bound1Cal(istep)
                    Else
                        BetLayer1(k1, m)
                    End If
                ElseIf k2 = i Then
                    If k1 = NL Then
                        Bound2Cal(istep)
                    Else
                        BetLayer2(k1, m)
                    End If
                Else
                    MeshCalc(k1, m)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same row dispatch as DifMatrix, but with the steady routines, which take their boundary data
    ''' from step 1.
    ''' </summary>
    Private Sub DifMatrixS(ByVal mb As Integer)

        '   差分行列マトリクス・右辺ベクトルの作成

        Dim k, mh, k1, m, k2, kb, i As Integer

        '   差分行列マトリクス・右辺ベクトルの初期化
        For k = 1 To Nall
            For mh = 1 To mb
                Tk(k, mh) = 0.0#
            Next
            Tf(k) = 0.0#
        Next
        '   各層のメッシュについて行列計算
        '     下部境界・層間・メッシュ内・上部境界
        For k1 = 1 To NL
            kb = KstartL(k1)
            i = Mesh(k1)
            For k2 = 1 To i
                m = kb + k2 - 1
                If k2 = 1 Then
                    If k1 = 1 Then
                        Bound1CalS()
                    Else
                        BetLayer1S(k1, m)
                    End If
                ElseIf k2 = i Then
                    If k1 = NL Then
                        Bound2CalS()
                    Else
                        BetLayer2S(k1, m)
                    End If
                Else
                    MeshCalcS(k1, m)
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Largest absolute change of any node over the finished time step, Tu against the step-start
    ''' TUx. The load handler uses it to decide whether to double the step, so it must run before
    ''' TUx is overwritten.
    ''' </summary>
    Private Sub DconcCalc(ByRef dconcx As Double)

        '   時間M回目とステップM+1回目の濃度変化量の確認

        Dim k As Integer
        Dim dconcy As Double

        dconcx = 0.0#
        For k = 1 To Nall
            dconcy = Math.Abs(Tu(k) - TUx(k))
            If dconcy > dconcx Then dconcx = dconcy
        Next

    End Sub
    ''' <summary>
    ''' Sizes the per-layer and per-node arrays, numbers the rows, and sets mesh widths and initial
    ''' concentrations. For transient runs it also prepares the step-start state and DtimeU. It must
    ''' run before any assembly, because this is where Nall, KstartL and DxL are set.
    ''' </summary>
    Private Sub InitialSet1()

        '   計算領域初期設定

        Dim k As Integer
        Dim m, kss, mesha, nmb As Integer
        Dim difbm, diffm As Single

        '   各層の開始行番号の算定
        ReDim KstartL(NL)
        ReDim DxL(NL)
        ReDim Dx2L(NL)
        ReDim ConcLB(NL)
        ReDim ConcLBx(NL)
        ' Rows are numbered consecutively across layers. Example: Mesh = 3, 4 gives KstartL = 1, 4
        ' and Nall = 7.
        kss = 1
        Nall = 0
        For k = 1 To NL
            KstartL(k) = kss
            Nall = Nall + Mesh(k)
            kss = kss + Mesh(k)
        Next
        ReDim Tf(Nall)
        ReDim Tu(Nall)
        ReDim TUx(Nall)
        kss = 0
        '   メッシュ寸法の計算
        For k = 1 To NL
            DxL(k) = (Rlength(k) / Mesh(k))
            Dx2L(k) = DxL(k) * DxL(k)
        Next
        '   初期濃度の設定
        If InitData > 0 Then
            kss = 0
            '   各層のメッシュ
            For k = 1 To NL
                '   メッシュ
                For mesha = 1 To Mesh(k)
                    kss = kss + 1
                    Tu(kss) = ConcInit(k, mesha)
                Next
            Next
        End If
        '   非定常解析の初期設定
        If Mstat > 0 Then
            kss = 0
            '   各層のメッシュ
            For k = 1 To NL
                '   メッシュ内
                For mesha = 1 To Mesh(k)
                    kss = kss + 1
                    TUx(kss) = Tu(kss)
                Next
                nmb = NumMat(k)
                ' Largest diffusivity in this layer's table, over entries 0 to NMdiv.
                For m = 0 To NMdiv(nmb)
                    diffm = DiffMat(nmb, m)
                    '   拡散係数の最大値
                    If m = 0 Then
                        difbm = diffm
                    ElseIf diffm > difbm Then
                        difbm = diffm
                    End If
                Next
                ' Example: Dx2L = 0.01 with a largest diffusivity of 0.02 gives 0.5. The first
                ' layer initialises DtimeU and later layers can only lower it.
                diffm = Dx2L(k) / difbm
                If k = 1 Or diffm < DtimeU Then
                    DtimeU = diffm
                End If
            Next
            '   境界面濃度の設定
            ConcSurf(1) = Tu(1)
            ConcSurf(2) = Tu(Nall)
            BoundCalc(1)
            For k = 1 To NL
                ConcLBx(k) = ConcLB(k)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Interior row: dconc1·(u(kb-1) - 2u(kb) + u(kb+1)) - u(kb)/Dtime on the left. On the right:
    ''' -TUx(kb)/Dtime minus dconc2 times the same three-point difference of step-start values. Each
    ''' coefficient is half of D/Δx².
    ''' </summary>
    Private Sub MeshCalc(ByVal i As Integer, ByVal kb As Integer)

        '   メッシュ内部：
        '   隣接メッシュ計算

        Dim m As Integer
        Dim difp, difm As Double
        Dim concs, concp, concm, dconc1, dconc2, rhs As Double

        concs = Tu(kb)
        m = NumMat(i)
        StateCalc(m, concs, difp)
        concm = TUx(kb)
        StateCalc(m, concm, difm)
        '   メッシュ境界面の拡散係数と主濃度
        '   　拡散係数の陰解法時の再計算
        If difp = 0.0# Then
            concp = 0.25# * (Tu(kb + 1) + 2.0# * concs + Tu(kb - 1))
            StateCalc(m, concp, difp)
        End If
        If difm = 0.0# Then
            concp = 0.25# * (TUx(kb + 1) + 2.0# * concm + TUx(kb - 1))
            StateCalc(m, concp, difm)
        End If
        '   行列表示
        dconc1 = difp / (2.0# * Dx2L(i))
        dconc2 = difm / (2.0# * Dx2L(i))
        rhs = TUx(kb) / Dtime
        Tk(kb, 1) = Tk(kb, 1) + dconc1
        Tk(kb, 2) = Tk(kb, 2) - 2.0# * dconc1 - 1 / Dtime
        Tk(kb, 3) = Tk(kb, 3) + dconc1
        '   熱流束の算定
        concs = dconc2 * (TUx(kb + 1) - 2.0# * TUx(kb) + TUx(kb - 1))
        Tf(kb) = Tf(kb) - rhs - concs

    End Sub


    ''' <summary>
    ''' Steady interior row: D/Δx² times the three-point difference, with D = DiffMat(material, 0)
    ''' and no right-hand-side term.
    ''' </summary>
    Private Sub MeshCalcS(ByVal i As Integer, ByVal kb As Integer)

        '   メッシュ内部：
        '   隣接メッシュ計算

        Dim m As Integer
        Dim difp As Double

        m = NumMat(i)
        difp = DiffMat(m, 0) / Dx2L(i)
        Tk(kb, 1) = Tk(kb, 1) + difp
        Tk(kb, 2) = Tk(kb, 2) - 2.0# * difp
        Tk(kb, 3) = Tk(kb, 3) + difp

    End Sub


    ''' <summary>
    ''' Draws the estimated remaining wall time on PictureBox1. The unfinished fraction (rmeshsum -
    ''' rmesh) / rmeshsum is scaled by TimeMax and then by b2/b1, wall seconds per unit of simulated
    ''' time. Example: rmeshsum = 10, rmesh = 4, TimeMax = 100, b2 = 2, b1 = 5 give 100·0.6·0.4 = 24
    ''' s.
    ''' </summary>
    Private Sub ReqTime(ByVal rmesh As Single, ByVal rmeshsum As Single, ByVal b1 As Double, ByVal b2 As Single)

        Dim ap As System.Drawing.Graphics
        Dim abu As String
        Dim afont As System.Drawing.Font
        Dim abrush As System.Drawing.Brush
        Dim ast As String
        Dim rch As Single

        ap = PictureBox1.CreateGraphics()
        afont = New System.Drawing.Font("ＭＳ ゴシック", 9)
        abrush = System.Drawing.Brushes.Black

        '   計算残時間の表示
        abu = ""
        ' A negative wall time is taken as a span across midnight and one day of seconds is added.
        If b2 < 0.0 Then
            b2 = b2 + 86400.0#
        End If
        rch = rmeshsum - rmesh
        rch = TimeMax * rch / rmeshsum
        rch = b2 * rch / b1
        TimConv(abu, rch)

        ast = "残り " & abu
        ap.Clear(System.Drawing.Color.White)
        ap.DrawString(ast, afont, abrush, 1.0F, 1.0F)
        ap.Dispose()
        afont.Dispose()

    End Sub
    ''' <summary>
    ''' Opens the result writer on file Fy and writes the header: title, input file Fm and analysis
    ''' kind. Transient runs add either the end time and output count (Nstep = 1) or the cycle
    ''' count, output cycle interval and step count, then the initial time step, the allowed change
    ''' per step and the step-limit flag. Every other writer routine relies on SwK being opened
    ''' here.
    ''' </summary>
    Private Sub ResFile1U()

        '   計算結果ファイル出力（計算の基礎データ）
        SwK = New System.IO.StreamWriter(Fy)
        Dim afile, fileout, complem, complem2, ast As String

        '   計算結果ファイルへ出力
        fileout = "＜＜１次元拡散解析の計算結果＞＞"
        SwK.WriteLine(fileout)
        SwK.WriteLine(Title)
        complem = "［入力データファイル］"
        afile = complem & "," & Fm
        SwK.WriteLine(afile)
        afile = "解析種類（0:定常、1:非定常）," & Str(Mstat)
        SwK.WriteLine(afile)

        If Mstat > 0 Then
            '   計算終了時間とメッシュ幅　、時間ステップ数

            If Nstep = 1 Then
                '   計算終了時間
                complem = "計算打切り時間"
                complem2 = "    出力時間メッシュ数"
                afile = complem & "," & Str(TimeMax) & "," & complem2 & "," & Str(Ntime)
                SwK.WriteLine(afile)
            Else
                '   計算サイクル数とステップ間出力間隔
                complem = "計算サイクル数"
                complem2 = "    出力サイクル間隔"
                ast = "境界条件のステップ数"
                afile = complem & "," & Str(Ncycle) & "," & complem2 & "," & Str(Idcycle)
                SwK.WriteLine(afile)
                '   境界条件のステップ数
                afile = ast & "," & Str(Nstep)
                SwK.WriteLine(afile)
            End If
            '   初期計算ステップ幅と１回の変化許容量
            complem = "計算時間間隔の初期値"
            complem2 = "    計算１回の濃度変化許容値"
            afile = complem & "," & Str(DtimeInit) & "," & complem2 & "," & Str(DconcMax)
            SwK.WriteLine(afile)
            '   ステップ幅の上限
            complem = "計算時間間隔の上限制約（0:なし、1:有り）"
            afile = complem & "," & Str(KindDtimeU)
            SwK.WriteLine(afile)
        End If
        '   区切り
        SwK.WriteLine("-----------------------------------------------")

    End Sub

    ''' <summary>
    ''' Writes the steady results in order: left surface, every node by layer, right surface, then
    ''' the interfaces. Meanwhile it tracks the lowest and highest value with its layer and mesh
    ''' code. Since k is set to 1 before the test, the range is seeded from the left surface value.
    ''' </summary>
    Private Sub ResFile3SU()

        '   拡散解析結果の出力（定常解析結果）

        Dim k, ksum, kblock As Integer
        Dim afile, complem As String
        Dim real1 As Single

        k = 1
        '   表面濃度の出力
        real1 = ConcSurf(1)
        afile = "＜境界番号、表面濃度＞," & "   1," & "  " & Str(real1)
        SwK.WriteLine(afile)

        '   濃度最低・最高データの記録（表面濃度）

        If k > 0 Then
            LConcRange(1) = 1
            LConcRange(2) = 1
            KConcRange(1) = -2
            KConcRange(2) = -2
            ConcRange(1) = real1
            ConcRange(2) = real1
        Else
            If real1 < ConcRange(1) Then
                LConcRange(1) = 1
                KConcRange(1) = -2
                ConcRange(1) = real1
            ElseIf real1 > ConcRange(2) Then
                LConcRange(2) = 1
                KConcRange(2) = -2
                ConcRange(2) = real1
            End If
        End If

        '   各層の濃度について
        ksum = 0
        ' ksum runs over global rows while k restarts at 1 in each layer, so the written mesh
        ' number is local to the layer.
        For kblock = 1 To NL
            '   文字列出力　区分け
            afile = "＜層番号＞," & "  " & Str(kblock)
            SwK.WriteLine(afile)
            '   文字列出力　メッシュ
            complem = "（メッシュ番号、濃度）"
            SwK.WriteLine(complem)

            '   各層の濃度について
            For k = 1 To Mesh(kblock)
                ksum = ksum + 1
                real1 = Tu(ksum)
                '   濃度出力
                afile = "  " & Str(k) & ",  " & Str(real1)
                SwK.WriteLine(afile)
                '   濃度最低・最高データの記録（定常解析）
                If real1 < ConcRange(1) Then
                    LConcRange(1) = kblock
                    KConcRange(1) = k
                    ConcRange(1) = real1
                ElseIf real1 > ConcRange(2) Then
                    LConcRange(2) = kblock
                    KConcRange(2) = k
                    ConcRange(2) = real1
                End If
            Next
            '   各層の濃度終り
        Next

        '   表面濃度の出力
        real1 = ConcSurf(2)
        afile = "＜境界番号、表面濃度＞," & "   2," & "  " & Str(real1)
        SwK.WriteLine(afile)
        '   濃度最低・最高データの記録（表面濃度）
        If real1 < ConcRange(1) Then
            LConcRange(1) = NL
            KConcRange(1) = -1
            ConcRange(1) = real1
        ElseIf real1 > ConcRange(2) Then
            LConcRange(2) = NL
            KConcRange(2) = -1
            ConcRange(2) = real1
        End If
        '   層間濃度
        If NL > 1 Then
            SwK.WriteLine("＜層間濃度＞")
            For k = 2 To NL
                real1 = ConcLB(k)
                afile = "  層" & Str(k - 1) & "・" & Str(k) & ",  " & Str(real1)
                SwK.WriteLine(afile)
                '   濃度最低・最高データの記録（層間濃度）
                If real1 < ConcRange(1) Then
                    LConcRange(1) = k - 1
                    KConcRange(1) = -1
                    ConcRange(1) = real1
                ElseIf real1 > ConcRange(2) Then
                    LConcRange(2) = k - 1
                    KConcRange(2) = -1
                    ConcRange(2) = real1
                End If
            Next
        End If
        '   区切り
        SwK.WriteLine("-----------------------------------------------")

    End Sub
    ''' <summary>
    ''' Writes one time snapshot in the steady layout, headed by output count and time or by cycle,
    ''' step and time. The extreme tracking also stores TimeNew. It is reset from the left surface
    ''' only when TimeNew is exactly zero, as set by the load handler before its first call.
    ''' </summary>
    Private Sub ResFile3U(ByVal itime As Integer, ByVal icycle As Integer, ByVal istep As Integer)

        '   拡散解析結果の出力（時系列解析結果）

        Dim k, ksum, kblock, jchar As Integer
        Dim afile, complem As String
        Dim real1 As Single

        '   時間の出力
        If Nstep = 1 Then
            afile = "＜時間メッシュ番号、時間＞," & "  " & Str(itime) & ",  " & Str(TimeNew)
            SwK.WriteLine(afile)
        Else
            afile = "＜サイクル番号、ステップ番号、時間＞," & "  " & Str(icycle) & ",  " & Str(istep)
            afile = afile & ",  " & Str(TimeNew)
            SwK.WriteLine(afile)
        End If

        '   初期値設定
        jchar = 0
        If TimeNew = 0.0# Then jchar = 1
        '   表面濃度の出力
        real1 = ConcSurf(1)
        afile = "＜境界番号、表面濃度＞," & "   1," & "  " & Str(real1)
        SwK.WriteLine(afile)

        '   濃度最低・最高データの記録（表面濃度）

        If jchar > 0 Then
            LConcRange(1) = 1
            LConcRange(2) = 1
            KConcRange(1) = -2
            KConcRange(2) = -2
            ConcRange(1) = real1
            ConcRange(2) = real1
            TConcRange(1) = 0.0#
            TConcRange(2) = 0.0#
            jchar = 0
        Else
            If real1 < ConcRange(1) Then
                LConcRange(1) = 1
                KConcRange(1) = -2
                ConcRange(1) = real1
                TConcRange(1) = TimeNew
            ElseIf real1 > ConcRange(2) Then
                LConcRange(2) = 1
                KConcRange(2) = -2
                ConcRange(2) = real1
                TConcRange(2) = TimeNew
            End If
        End If

        '   各層の濃度について
        ksum = 0
        For kblock = 1 To NL
            '   文字列出力　区分け
            afile = "＜層番号＞," & "  " & Str(kblock)
            SwK.WriteLine(afile)
            '   文字列出力　メッシュ
            complem = "（メッシュ番号、濃度）"
            SwK.WriteLine(complem)

            '   各層の濃度について
            For k = 1 To Mesh(kblock)
                ksum = ksum + 1
                real1 = Tu(ksum)
                '   濃度出力
                afile = "  " & Str(k) & ",  " & Str(real1)
                SwK.WriteLine(afile)
                '   濃度最低・最高データの記録（時系列解析）
                If real1 < ConcRange(1) Then
                    LConcRange(1) = kblock
                    KConcRange(1) = k
                    ConcRange(1) = real1
                    TConcRange(1) = TimeNew
                ElseIf real1 > ConcRange(2) Then
                    LConcRange(2) = kblock
                    KConcRange(2) = k
                    ConcRange(2) = real1
                    TConcRange(2) = TimeNew
                End If
            Next
            '   各層の濃度終り
        Next

        '   表面濃度の出力
        real1 = ConcSurf(2)
        afile = "＜境界番号、表面濃度＞," & "   2," & "  " & Str(real1)
        SwK.WriteLine(afile)
        '   濃度最低・最高データの記録（表面濃度）
        If real1 < ConcRange(1) Then
            LConcRange(1) = NL
            KConcRange(1) = -1
            ConcRange(1) = real1
            TConcRange(1) = TimeNew
        ElseIf real1 > ConcRange(2) Then
            LConcRange(2) = NL
            KConcRange(2) = -1
            ConcRange(2) = real1
            TConcRange(2) = TimeNew
        End If

        '   層間濃度
        If NL > 1 Then
            SwK.WriteLine("＜層間濃度＞")
            For k = 2 To NL
                real1 = ConcLB(k)
                afile = "  層" & Str(k - 1) & "・" & Str(k) & ",  " & Str(real1)
                SwK.WriteLine(afile)
                '   濃度最低・最高データの記録（時系列解析）
                If real1 < ConcRange(1) Then
                    LConcRange(1) = k - 1
                    KConcRange(1) = -1
                    ConcRange(1) = real1
                    TConcRange(1) = TimeNew
                ElseIf real1 > ConcRange(2) Then
                    LConcRange(2) = k - 1
                    KConcRange(2) = -1
                    ConcRange(2) = real1
                    TConcRange(2) = TimeNew
                End If
            Next
        End If
        '   区切り
        SwK.WriteLine("-----------------------------------------------")

    End Sub
    ''' <summary>
    ''' Writes the lowest and highest concentration with layer and mesh code, and builds the same
    ''' text in CalcRes for the closing message. Space pads each field to start at character columns
    ''' 12, 32 and 46; for example "濃度Min,  " has 8 characters and gets 4 spaces.
    ''' </summary>
    Private Sub ResFile4SU()

        '   拡散解析結果の出力（定常解析結果）

        Dim k As Integer
        Dim ast, astt, zmsg2 As String

        SwK.WriteLine("＜最低・最高濃度データ＞")
        astt = "注）メッシュ番号の記号　 L：層左端、 R：層右端"
        SwK.WriteLine(astt)
        CalcRes = "＜最低・最高濃度データ＞" & vbCrLf & astt
        zmsg2 = "変数項目、    値、              層番号、メッシュ番号"
        SwK.WriteLine(zmsg2)
        CalcRes = CalcRes & vbCrLf & zmsg2
        '   計算結果ファイルへ出力
        '   濃度の最低・最高データについて（定常解析）
        For k = 1 To 2
            Select Case k
                Case 1
                    zmsg2 = "濃度Min"
                Case 2
                    zmsg2 = "濃度Max"
            End Select
            zmsg2 = zmsg2 & ",  "
            '     値
            zmsg2 = zmsg2 & Space(12 - Len(zmsg2)) & Str(ConcRange(k)) & ",  "
            '     層番号
            zmsg2 = zmsg2 & Space(32 - Len(zmsg2)) & Str(LConcRange(k)) & ",  "
            '     メッシュ番号
            If KConcRange(k) = -2 Then
                ast = " L"
            ElseIf KConcRange(k) = -1 Then
                ast = " R"
            Else
                ast = Str(KConcRange(k))
            End If
            zmsg2 = zmsg2 & Space(46 - Len(zmsg2)) & ast
            SwK.WriteLine(zmsg2)
            CalcRes = CalcRes & vbCrLf & zmsg2
        Next

    End Sub
    ''' <summary>
    ''' Transient version of ResFile4SU that also writes the time of each extreme, starting at
    ''' column 54.
    ''' </summary>
    Private Sub ResFile4U()

        '   拡散解析結果の出力（時系列解析結果）

        Dim k As Integer
        Dim ast, astt, zmsg2 As String

        SwK.WriteLine("＜最低・最高濃度データ＞")
        astt = "注）メッシュ番号の記号　 L：層左端、 R：層右端"
        SwK.WriteLine(astt)
        CalcRes = "＜最低・最高濃度データ＞" & vbCrLf & astt
        zmsg2 = "変数項目、    値、              層番号、メッシュ番号、 時間"
        SwK.WriteLine(zmsg2)
        CalcRes = CalcRes & vbCrLf & zmsg2
        '   計算結果ファイルへ出力
        '   濃度の最低・最高データについて
        For k = 1 To 2
            Select Case k
                Case 1
                    zmsg2 = "濃度Min"
                Case 2
                    zmsg2 = "濃度Max"
            End Select
            zmsg2 = zmsg2 & ",  "
            '     値
            zmsg2 = zmsg2 & Space(12 - Len(zmsg2)) & Str(ConcRange(k)) & ",  "
            '     層番号
            zmsg2 = zmsg2 & Space(32 - Len(zmsg2)) & Str(LConcRange(k)) & ",  "
            '     メッシュ番号
            If KConcRange(k) = -2 Then
                ast = " L"
            ElseIf KConcRange(k) = -1 Then
                ast = " R"
            Else
                ast = Str(KConcRange(k))
            End If
            zmsg2 = zmsg2 & Space(46 - Len(zmsg2)) & ast & ",  "
            '     時間
            zmsg2 = zmsg2 & Space(54 - Len(zmsg2)) & Str(TConcRange(k))
            SwK.WriteLine(zmsg2)
            CalcRes = CalcRes & vbCrLf & zmsg2
        Next

    End Sub
    ''' <summary>
    ''' Forward elimination on the band matrix without pivoting. Column mh of Tk holds the diagonal,
    ''' later columns the entries to its right and earlier ones those to its left. Each row from 1
    ''' to nx-1 is divided by its diagonal, then multiples of it are subtracted from the rows below
    ''' within the band. Row nx is not divided, which is why the caller solves Tf(nx) before
    ''' Solver2.
    ''' </summary>
    Private Sub Solver1(ByVal mh As Integer, ByVal nx As Integer)

        '   前進行に関する計算

        Dim k1, mrate, k2, istt, maf, kmd, kmf As Integer
        Dim rated As Double
        Dim zmsg3 As String

        For k1 = 1 To nx - 1
            istt = mh
            ' istt counts the diagonal and the columns to its right that exist near the matrix
            ' end; with mh = 2, k1 + 1 never exceeds nx in this loop, so istt stays 2.
            If k1 + mh - 1 > nx Then istt = nx - k1 + 1
            rated = Tk(k1, mh)
            ' A zero pivot cannot be divided by, so the program ends after closing the result
            ' file.
            If rated = 0.0# Then
                zmsg3 = "計算実行エラー"
                MsgBox("変数番号" + LTrim(Str(k1)) + "で" _
                        + "ピボット変数が０になりました。", , zmsg3)
                SwK.Close()
                End
            End If
            For maf = 2 To istt
                kmd = mh + maf - 1
                Tk(k1, kmd) = Tk(k1, kmd) / rated
            Next
            Tf(k1) = Tf(k1) / rated
            '   行列要素である連立方程式の解法
            For k2 = 2 To istt
                mrate = k2 + k1 - 1
                ' Column of row mrate that lies under the pivot: mh - (k2 - 1). maf is then reused
                ' as the loop counter below.
                maf = mh - k2 + 1
                rated = Tk(mrate, maf)
                If rated <> 0.0# Then
                    For maf = 2 To istt
                        ' Rows are stored relative to their own diagonal, so an entry right of the
                        ' pivot in row k1 lands k2 - 1 columns further left in row mrate. Example
                        ' with mh = 2, k2 = 2: Tk(k1, 3) updates Tk(k1 + 1, 2).
                        kmf = maf - k2 + mh
                        kmd = mh + maf - 1
                        Tk(mrate, kmf) = Tk(mrate, kmf) _
                                        - rated * Tk(k1, kmd)
                    Next
                    Tf(mrate) = Tf(mrate) - rated * Tf(k1)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Back substitution after Solver1. Rows 1 to nx-1 have unit diagonal and Tf(nx) is already
    ''' solved, so each row subtracts its right-hand entries times the solved values below it,
    ''' leaving the solution in Tf.
    ''' </summary>
    Private Sub Solver2(ByVal mh As Integer, ByVal nx As Integer)

        '   連立方程式の解法

        Dim k1, istt, kr, k2, kmd As Integer
        Dim sumr As Double

        For k1 = nx - 1 To 1 Step -1
            sumr = 0.0#
            istt = mh
            If k1 + mh - 1 > nx Then istt = nx - k1 + 1
            For k2 = 2 To istt
                kr = k2 + k1 - 1
                kmd = mh + k2 - 1
                sumr = sumr + Tk(k1, kmd) * Tf(kr)
            Next
            Tf(k1) = Tf(k1) - sumr
        Next

    End Sub


    ''' <summary>
    ''' Linear interpolation of diffusivity against concentration in the table of material kmat,
    ''' with NMdiv(kmat) segments. Outside the table the end values are held, and the search expects
    ''' ConcMat to increase with the index. Example: ConcMat 0 and 10 with DiffMat 1 and 3 give
    ''' (2.5·3 + 7.5·1) / 10 = 1.5 at concentration 2.5.
    ''' </summary>
    Private Sub StateCalc(ByVal kmat As Integer, ByVal concmesh As Double, ByRef diffmesh As Double)

        '   土質特性テーブルより、該当する拡散係数を抽出する
        '
        '   直線補間法によって拡散係数を求める
        Dim k As Integer
        Dim dcon1, dcon2, dcon As Double

        If NMdiv(kmat) = 0 Then
            diffmesh = DiffMat(kmat, 0)
        ElseIf concmesh < ConcMat(kmat, 0) Then
            diffmesh = DiffMat(kmat, 0)
        ElseIf concmesh > ConcMat(kmat, NMdiv(kmat)) Then
            diffmesh = DiffMat(kmat, NMdiv(kmat))
        Else
            For k = 1 To NMdiv(kmat)
                If concmesh <= ConcMat(kmat, k) Then
                    dcon1 = concmesh - ConcMat(kmat, k - 1)
                    dcon2 = ConcMat(kmat, k) - concmesh
                    dcon = dcon1 + dcon2
                    ' Two equal breakpoints at the sought concentration give zero span, so their
                    ' diffusivities are averaged.
                    If dcon <> 0.0# Then
                        diffmesh = (dcon1 * DiffMat(kmat, k) + dcon2 * DiffMat(kmat, k - 1)) _
                                    / dcon
                    Else
                        diffmesh = 0.5# * (DiffMat(kmat, k) + DiffMat(kmat, k - 1))
                    End If
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Formats seconds as hours, minutes and seconds, adding one to the seconds before rounding.
    ''' Example: 3725.4 gives 1 h, 2 min and CInt(6.4) = 6, written " 1h 2min 6s" because Str puts a
    ''' space before non-negative numbers.
    ''' </summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)

        '   計算残時間の定型表示
        Dim hour As Single
        Dim min As Single

        hour = Int(rsec / 3600)
        rsec = rsec - hour * 3600
        min = Int(rsec / 60)
        rsec = rsec + 1 - min * 60
        tima = Str(hour) & "h" & Str(min) & "min" & Str(CInt(rsec)) & "s"

    End Sub
    ''' <summary>
    ''' Wall seconds from date1 to date2 from their time-of-day fields, with 86400 added once
    ''' whenever the calendar dates differ. Example: 23:59:50 to 00:00:10 the next day gives 86410 -
    ''' 86390 = 20.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single

        '   計算所要時間の計算
        Dim Ts, Tsum As Single

        If date1.Date <> date2.Date Then
            Tsum = 86400.0#
        End If
        Ts = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        Ts = Ts + 0.001 * date1.Millisecond
        Tsum = Tsum + 3600 * date2.Hour + 60 * date2.Minute
        Tsum = Tsum + date2.Second
        Tsum = Tsum + 0.001 * date2.Millisecond
        TimeLap = Tsum - Ts

    End Function
    ''' <summary>
    ''' Surface value of boundary ib from the current Tu and step istep's data: ib = 1 uses node 1
    ''' and KindBoundL, any other ib node Nall and KindBoundR.
    ''' </summary>
    Private Sub TsurfCalc(ByVal ib As Integer, ByVal istep As Integer, ByRef concs As Double)

        '   境界条件より左右の表面濃度の算定

        Dim kp, mp, kind As Integer
        Dim difb1, difb2, tempzd, difp, concp As Double

        If ib = 1 Then
            kp = 1
            concp = Tu(1)
            kind = KindBoundL(istep)
        Else
            kp = NL
            concp = Tu(Nall)
            kind = KindBoundR(istep)
        End If
        '   表面境界の種類
        Select Case kind
            '   流出入なしの場合（上下100％の反射型)
            Case 0
                concs = concp
            '   濃度が規定
            Case 1
                If ib = 1 Then
                    concs = BoundDataL(istep, 1)
                Else
                    concs = BoundDataR(istep, 1)
                End If
            '   混合型(有孔境界)
            Case 2
                ' Mixed kind balances exchange h·(C_out - C) with diffusion (2D/Δx)·(C - u) over
                ' the half cell, giving (h·C_out + (2D/Δx)·u) / (h + 2D/Δx). Example: h = 1, C_out
                ' = 10, 2D/Δx = 2, u = 4 give 18 / 3 = 6.
                mp = NumMat(kp)
                StateCalc(mp, concp, difp)
                '   有孔境界
                tempzd = 2.0# * difp / DxL(kp)
                If ib = 1 Then
                    difb1 = BoundDataL(istep, 2) * BoundDataL(istep, 1) + tempzd * concp
                    difb2 = BoundDataL(istep, 2) + tempzd
                Else
                    difb1 = BoundDataR(istep, 2) * BoundDataR(istep, 1) + tempzd * concp
                    difb2 = BoundDataR(istep, 2) + tempzd
                End If
                If difb2 <> 0.0# Then
                    concs = difb1 / difb2
                Else
                    If ib = 1 Then
                        concs = 0.5# * (BoundDataL(istep, 1) + concp)
                    Else
                        concs = 0.5# * (BoundDataR(istep, 1) + concp)
                    End If
                End If
            '   流束が規定
            Case 3
                mp = NumMat(kp)
                StateCalc(mp, concp, difp)
                If ib = 1 Then
                    tempzd = BoundDataL(istep, 1)
                Else
                    tempzd = BoundDataR(istep, 1)
                End If
                ' Given flux q: the surface lies q·Δx/(2D) below the node. Example: q = 1, Δx =
                ' 0.5, D = 0.25 lower it by 1.
                If difp > 0.0# Then
                    concs = concp - tempzd * DxL(kp) / (2.0# * difp)
                Else
                    concs = concp
                End If
                ' A negative result is replaced by half the surface value held before this call.
                If concs < 0.0# Then concs = 0.5# * ConcSurf(ib)
        End Select

    End Sub

    ''' <summary>
    ''' Steady counterpart of TsurfCalc with step-1 data and DiffMat(material, 0); its given-flux
    ''' case divides by that diffusivity directly, so it must be non-zero.
    ''' </summary>
    Private Sub TsurfCalcS(ByVal ib As Integer, ByRef concs As Double)

        '   境界条件より左右の表面濃度の算定

        Dim kp, mp, kind As Integer
        Dim tempzd, difm, difp, concp As Double

        If ib = 1 Then
            kp = 1
            concp = Tu(1)
            kind = KindBoundL(1)
        Else
            kp = NL
            concp = Tu(Nall)
            kind = KindBoundR(1)
        End If
        '   表面境界の種類
        Select Case kind
            '   流出入なしの場合（上下100％の反射型)
            Case 0
                concs = concp
            '   濃度が規定
            Case 1
                If ib = 1 Then
                    concs = BoundDataL(1, 1)
                Else
                    concs = BoundDataR(1, 1)
                End If
            '   混合型(有孔境界)
            Case 2
                mp = NumMat(kp)
                '   有孔境界
                tempzd = 2.0# * DiffMat(mp, 0) / DxL(kp)
                If ib = 1 Then
                    difm = BoundDataL(1, 2) * BoundDataL(1, 1) + tempzd * concp
                    difp = BoundDataL(1, 2) + tempzd
                Else
                    difm = BoundDataR(1, 2) * BoundDataR(1, 1) + tempzd * concp
                    difp = BoundDataR(1, 2) + tempzd
                End If
                If difp <> 0.0# Then
                    concs = difm / difp
                Else
                    If ib = 1 Then
                        concs = 0.5# * (BoundDataL(1, 1) + concp)
                    Else
                        concs = 0.5# * (BoundDataR(1, 1) + concp)
                    End If
                End If
            '   流束が規定
            Case 3
                mp = NumMat(kp)
                If ib = 1 Then
                    tempzd = BoundDataL(1, 1)
                Else
                    tempzd = BoundDataR(1, 1)
                End If
                concs = concp - tempzd * DxL(kp) / (2.0# * DiffMat(mp, 0))
                If concs < 0.0# Then concs = 0.5# * ConcSurf(ib)
        End Select

    End Sub

    ''' <summary>
    ''' Runs the whole analysis when the form loads and closes the form at the end. It writes the
    ''' header, runs InitialSet1, sizes the band matrix to Nall rows and 3 columns, then performs
    ''' one steady solve or the time loop. It finishes with the extreme table, a closing line in the
    ''' file and a message box with CalcRes.
    ''' </summary>
    Private Sub Diff1DCal3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim afile, tima As String
        Dim kv, jp, ksa, jh, jt, mb, ksr, kd, jd, k, kb, kp As Integer
        Dim realp, rref1, rref3, rmesh, imax, telsd As Single
        Dim timea As Date
        Dim timeb As Date
        Dim timec As Date
        Dim timex, dconcx, timexx, timerem, tspan, timed, tspana, tspanb, timee As Double
        Dim ap As System.Drawing.Graphics
        Dim afont As System.Drawing.Font
        Dim abrush As System.Drawing.Brush

        ' Status text is drawn on PictureBox2 throughout the run.
        ap = PictureBox2.CreateGraphics()
        afont = New System.Drawing.Font("ＭＳ ゴシック", 9)
        abrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        tima = ""
        Me.Show()
        '   計算開始時刻の記録
        TimCal(0, tima)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        Me.Refresh()

        Fw1 = 0
        Fw2 = 100

        '   計算結果ファイル出力（計算の基礎データ）
        ResFile1U()

        '   初期設定処理
        afile = "初期設定処理  "
        TimCal(1, tima)
        afile = afile & tima
        ap.Clear(System.Drawing.Color.White)
        ap.DrawString(afile, afont, abrush, 1.0F, 1.0F)
        InitialSet1()
        '     各行列の大きさの設定
        mb = 3
        kd = 2
        ReDim Tk(Nall, mb)

        If Mstat = 0 Then
            '   定常解析の計算
            '     行列の作成
            DifMatrixS(mb)
            '       連立方程式の解法
            '       　前進計算
            '       　後退代入
            Solver1(kd, Nall)
            ' Solver1 leaves the last row undivided, so its value is solved here before back
            ' substitution.
            Tf(Nall) = Tf(Nall) / Tk(Nall, kd)
            Solver2(kd, Nall)
            '       拡散計算結果の取得（定常）
            For k = 1 To Nall
                Tu(k) = Tf(k)
            Next
            '   境界面の表面濃度および層間濃度を計算する
            BoundCalcS()
            '   拡散解析結果の出力（定常解析の場合）
            ResFile3SU()
            '   最低・最高濃度の出力
            ResFile4SU()
        Else

            '   時系列解析の場合
            If Nstep = 1 Then
                ' Progress per output is one of Ntime parts with Nstep = 1. Otherwise it is per
                ' unit of simulated time over Ncycle cycles of the summed step lengths. Example:
                ' TimeStep 2 and 3 with Ncycle = 4 give imax = 20 and 5 per unit.
                rref1 = (Fw2 - Fw1) / Ntime
                imax = Ntime
            Else
                timex = 0.0#
                For k = 1 To Nstep
                    timex = timex + TimeStep(k)
                Next
                imax = Ncycle * timex
                rref1 = (Fw2 - Fw1) / imax
            End If
            kv = 0
            TimeNew = 0.0#
            kp = 0
            ksa = 0
            ' Snapshot at time zero, which also resets the extreme tracking.
            ResFile3U(kv, kp, ksa)
            '       計算開始時刻
            timec = Now()
            tspana = 0.0#
            timeb = timec
            tspanb = 0.0#
            kv = 1
            kp = 1
            Dtime = DtimeInit
            timexx = Dtime
            '       各タイムステップ・ステップの時間の算定
            '       　メッシュ幅固定
            If Nstep = 1 Then
                ' tspan is the span between outputs or boundary steps and caps the time step;
                ' timee is the next time at which an output or step change falls.
                tspan = TimeMax / Ntime
                '       　メッシュ幅可変
            Else
                tspan = TimeStep(1)
                jh = Idcycle
                timed = 0.0#
                timea = timec
            End If
            TimeNew = Dtime
            timee = tspan
            jt = 0
            ksa = 1
            '       時系列における各タイムステップ・ステップの計算
            afile = "各時間ステップ計算中   "
            TimCal(1, tima)
            afile = afile & tima
            ap.Clear(System.Drawing.Color.White)
            ap.DrawString(afile, afont, abrush, 1.0F, 1.0F)

            ' At most jd = 10 assemble-and-solve passes per time step, with diffusivity re-read
            ' from each new iterate.
            jd = 10
            ksr = 0
            Do
                '         時系列のメッシュ計算
                '         行列の作成
                For jp = 1 To jd
                    DifMatrix(ksa, mb)
                    '           連立方程式の解法
                    '             前進計算
                    '             後退代入
                    Solver1(kd, Nall)
                    Tf(Nall) = Tf(Nall) / Tk(Nall, kd)
                    Solver2(kd, Nall)
                    ' Convergence is tested only from the second pass, since the first pass
                    ' compares against the step-start state.
                    If jp > 1 Then
                        '             収束の確認
                        ConvCheck(kb, realp)
                    End If
                    '           拡散計算結果の取得
                    For k = 1 To Nall
                        Tu(k) = Tf(k)
                    Next
                    ' kb comes from ConvCheck and is tested only after Tu has taken the new
                    ' solution.
                    If jp > 1 And kb > 0 Then Exit For
                Next
                '         境界面の表面濃度および層間濃度を計算する
                BoundCalc(ksa)

                If Nstep = 1 Then
                    timea = timec
                    timed = tspana
                End If
                ' Rolling window: the latest stamp moves to the previous slot, and with Nstep = 1
                ' the previous one moves to the earlier slot.
                timec = timeb
                tspana = tspanb
                timeb = Now()
                tspanb = TimeNew
                '         基準時刻に達した場合の処理
                If TimeNew > 0.9999 * timee Then
                    TimeNew = timee
                    If Nstep = 1 Then
                        kb = 1
                    Else
                        ' With several boundary steps, output happens in every step of cycle jh.
                        ' Once the last step of that cycle is done, jh moves on by Idcycle, capped
                        ' at Ncycle.
                        If kp = jh Then
                            kb = 1
                            If ksa = Nstep Then
                                jh = jh + Idcycle
                                If jh > Ncycle Then jh = Ncycle
                            End If
                        Else
                            kb = 0
                        End If
                    End If
                    '             時系列解析の結果出力
                    If kb > 0 Then
                        ResFile3U(kv, kp, ksa)
                    End If
                    If Nstep = 1 Then
                        rmesh = kv
                    Else
                        rref3 = timee - rmesh
                        rmesh = timee
                    End If
                    '           　メッシュ幅固定
                    If Nstep = 1 Then
                        timex = tspana - timed
                        If timex >= Dtime Then
                            telsd = TimeLap(timea, timec)
                        Else
                            timex = Dtime
                            telsd = TimeLap(timec, timeb)
                        End If
                        '                 　メッシュ幅可変
                    Else
                        timex = tspanb - timed
                        telsd = TimeLap(timea, timeb)
                    End If
                    '             経過表示
                    ReqTime(rmesh, imax, timex, telsd)
                    '               　メッシュ幅固定
                    If Nstep = 1 Then
                        Fw1 = Fw1 + rref1
                        '               　メッシュ幅可変
                    Else
                        Fw1 = Fw1 + rref3 * rref1
                    End If
                    ProgressBar1.Value = 100 * Fw1 / Fw2
                    '               　メッシュ幅固定
                    If Nstep = 1 Then
                        ' The next output time is the kv-th of Ntime equal parts of TimeMax. With
                        ' several steps the step index wraps to 1 after the last step and the
                        ' cycle advances; jt = 1 requests a time-step reset below.
                        kv = kv + 1
                        timee = TimeMax * kv / Ntime
                        '               　メッシュ幅可変
                    Else
                        If ksa < Nstep Then
                            ksa = ksa + 1
                        Else
                            kp = kp + 1
                            ksa = 1
                        End If
                        timee = timee + TimeStep(ksa)
                        jt = 1
                    End If
                End If

                If Nstep = 1 Then
                    If kv > Ntime Then ksr = 1
                Else
                    If kp > Ncycle Then ksr = 1
                End If
                If ksr = 0 Then
                    ' The step grows only while the candidate timexx is below tspan and equals the
                    ' step just used. If the largest change over the step is zero or below half of
                    ' DconcMax, the candidate doubles, capped by DtimeU when KindDtimeU > 0 and by
                    ' tspan.
                    If timexx < tspan Then
                        Call DconcCalc(dconcx)
                        If timexx = Dtime Then
                            If dconcx = 0.0# Or dconcx < 0.5# * DconcMax Then
                                timexx = 2 * Dtime
                                If KindDtimeU > 0 AndAlso timexx > DtimeU Then
                                    timexx = DtimeU
                                End If
                            End If
                            If timexx > 0.999# * tspan Then timexx = tspan
                        End If
                    End If
                    ' The accepted state becomes the step-start state for the next step's explicit
                    ' half and interface rows.
                    For k = 1 To Nall
                        TUx(k) = Tu(k)
                    Next

                    For k = 1 To NL
                        ConcLBx(k) = ConcLB(k)
                    Next

                    timerem = timee - TimeNew
                    '           基準時刻に達した場合と経過時間が短い場合の処理
                    If jt = 0 Then
                        ' Land exactly on the target: if the remaining time is within 1.001 times
                        ' the candidate, the step is that remainder. Example: timee = 10, TimeNew
                        ' = 9.5, timexx = 1 give Dtime = 0.5.
                        If timerem < 1.001 * timexx Then
                            Dtime = timerem
                        Else
                            Dtime = timexx
                        End If
                    Else
                        ' After a boundary-step change the timers restart, the step falls back to
                        ' DtimeInit and the new step's length becomes the cap.
                        timec = Now()
                        tspana = TimeNew
                        timeb = timec
                        tspanb = 0.0#
                        timed = tspana
                        timea = timec
                        Dtime = DtimeInit
                        timexx = Dtime
                        tspan = TimeStep(ksa)
                    End If

                    TimeNew = TimeNew + Dtime
                End If

                ' After this line jt is 0 whichever way the test goes.
                If NMdivMax > 0 Or jt > 0 Then jt = 0

                afile = "ﾙｰﾌﾟ終了   "

                TimCal(1, tima)
                afile = afile & tima
                ap.Clear(System.Drawing.Color.White)
                ap.DrawString(afile, afont, abrush, 1.0F, 1.0F)
                ' DoEvents lets the form repaint and respond between time steps.
                System.Windows.Forms.Application.DoEvents()
            Loop Until ksr = 1
            '       最低・最高濃度の出力
            ResFile4U()
        End If

        ' Both branches end here: the bar is filled, the end time is written and the result file
        ' is closed before the final message.
        ProgressBar1.Value = 100
        TimCal(1, tima)
        afile = "END   " + tima
        SwK.WriteLine(afile)
        SwK.Close()
        Label1.Text = "計算終了！"
        Label2.Text = "計算結果をファイルへ出力しました。"
        Label3.Text = afile

        afile = "計算が終了しました。"
        Me.BringToFront()
        afile = afile & vbCrLf & CalcRes
        MsgBox(afile, , "計算確認")
        ap.Clear(System.Drawing.Color.White)
        ap.Dispose()
        Me.Close()

    End Sub
End Class
