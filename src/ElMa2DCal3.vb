''' <summary>
''' Runs an eight-node quadrilateral finite element field calculation when the form loads, for
''' electrostatic, magnetostatic or eddy-current problems in planar or axisymmetric form, and writes
''' the results to the report in SwK. The load handler renumbers nodes to narrow the band, maps dofs
''' to equations in Lcomp and sizes the profile store Tk. Then, on each iteration, it adds sources
''' into Tf, assembles, imposes prescribed values, solves in place and derives nodal vectors. The
''' nonsymmetric eddy case uses the A-suffixed routines. ShapeFunc must precede JacobElem at each
''' point because both fill shared scratch arrays.
''' </summary>
Public Class ElMa2DCal3
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Report writer. ResFile1U opens it and the result and force routines write to it. It is
    ''' closed at the end of the load handler, or just before End in the fatal-error branches, so
    ''' the text already written is kept.
    ''' </summary>
    Dim SwK As System.IO.StreamWriter
    ''' <summary>
    ''' Progress-bar end points, set to 0 and 100 by the load handler. The solvers blend them as
    ''' fw·Fw1 + (1 − fw)·Fw2 to move the bar while factoring.
    ''' </summary>
    Dim Fw1, Fw2 As Single
    ''' <summary>
    ''' Count of nodes held at zero automatically when KindBound is 0. InitialSet1 fills it together
    ''' with NrestA.
    ''' </summary>
    Dim NboundA As Integer
    ''' <summary>
    ''' Number of free equations left after restrained dofs are dropped. Equation numbers in Lcomp
    ''' run 1..Neff, and Tf is sized 0..Neff.
    ''' </summary>
    Dim Neff As Integer
    ''' <summary>
    ''' Total number of Tk entries reserved by InitialSet2 or InitialSet2A. The per-iteration reset
    ''' in the load handler clears exactly this many.
    ''' </summary>
    Dim NumEff As Integer
    ''' <summary>
    ''' Idiag(k) is the Tk index of the diagonal of equation k. Kmag flags materials that ElemMatrix
    ''' gives the fixed coefficient 1/Rmyu(KMenv, 0); InitialSet1 sets it only when KindField is 2.
    ''' </summary>
    Dim Idiag(), Kmag() As Integer
    ''' <summary>
    ''' Node number at which the matching VarMax entry was reached; ResFile6 prints both.
    ''' </summary>
    Dim KVarMax(5) As Integer
    ''' <summary>
    ''' Lcomp(Ndim·(p − 1) + c) is the equation number of component c of the node at renumbered
    ''' position p, or 0 when that dof is held at zero. Reads through index 0 land in Tf(0), which
    ''' VectorCalc resets to 0.
    ''' </summary>
    Dim Lcomp() As Integer
    ''' <summary>
    ''' Original node numbers of the automatically restrained nodes. InitialSet1 turns each one into
    ''' zeroed Lcomp entries through Kcomp.
    ''' </summary>
    Dim NrestA() As Integer
    ''' <summary>
    ''' NumDiag(k) is the height of equation k's profile, including the diagonal. Nw counts, per
    ''' renumbered node, the elements that use it; VectorCalc divides by it to average element
    ''' contributions, and EddyCurrent rebuilds it counting conducting elements only.
    ''' </summary>
    Dim NumDiag(), Nw() As Integer
    ''' <summary>
    ''' Area accumulates per material. Ds and Dt hold shape-function derivatives in the local
    ''' coordinates s and t, from ShapeFunc or SideJacob. Dx and Dy hold the same derivatives in
    ''' global coordinates, from JacobElem or JacobElemC.
    ''' </summary>
    Dim Area(), Ds(8), Dt(8), Dx(8), Dy(8) As Double
    ''' <summary>
    ''' Element matrix of size Nvar × Nvar. ElemMatrix fills only its upper triangle and ElemMatrixC
    ''' fills all of it, matching what Store and StoreA read.
    ''' </summary>
    Dim Ek(,) As Double
    ''' <summary>
    ''' Qq is the eight-entry element source vector built in QintSet. RIe and RIeb are per-material
    ''' real and imaginary sums: DataMat column 3 times area from QintSet, plus eddy current from
    ''' ElemMatrixI.
    ''' </summary>
    Dim Qq(8), RIe(), RIeb() As Double
    ''' <summary>
    ''' Per-material real and imaginary results of Impedance, printed by ResFile5 and divided there
    ''' by RIe.
    ''' </summary>
    Dim RImp(), RImpb() As Double
    Dim RImpP(), RImpPb() As Double
    ''' <summary>
    ''' Shape holds the eight shape-function values at the current point, and TE and TEb are element
    ''' nodal values that JacobElem interpolates. Tf holds the source vector before solving and the
    ''' solution after. TfOld and TfOldx keep the last two solutions for FluctCheck and RelaxCalc.
    ''' </summary>
    Dim Shape(8), TE(8), TEb(8), Tf(), TfOld(), TfOldx() As Double
    ''' <summary>
    ''' TG and TGb are TE and TEb interpolated at each Gauss point, in nine slots. Tk is the global
    ''' matrix in profile storage, which the solvers factor in place.
    ''' </summary>
    Dim TG(9), TGb(9), Tk() As Double
    ''' <summary>
    ''' TUx and TUy are nodal vector components indexed by renumbered node, and TUxb and TUyb are
    ''' their imaginary parts in the eddy case. TUA is the magnitude, which the next iteration feeds
    ''' back into the material lookups.
    ''' </summary>
    Dim TUA(), TUx(), TUxb(), TUy() As Double
    Dim TUyb() As Double
    ''' <summary>
    ''' Largest reported value per output column: compared by absolute value in the static case and
    ''' by magnitude in the eddy case.
    ''' </summary>
    Dim VarMax(5) As Single
    ''' <summary>
    ''' Per-material eddy loss, summed in ElemMatrixI.
    ''' </summary>
    Dim WEddy() As Double
    ''' <summary>
    ''' Global coordinates of each Gauss point, filled by JacobElem. XG also scales the axisymmetric
    ''' integrals through the factor Dpai·XG.
    ''' </summary>
    Dim XG(9), YG(9) As Double

#Region " このコードはデザイナの操作のために必要です。 "
    Public Sub New()
        MyBase.New()

        'このコールは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() コールの後で初期化を追加します。
    End Sub

#End Region

    Private Sub BandWidthS(ByRef mb As Integer)
        Dim nx As Integer
        Dim ie, i1, i2, ip, it, nbmax As Integer
        nbmax = 0
        For ie = 1 To Nelem
            For i1 = 1 To 7
                ip = NNelem(ie, i1)
                For i2 = i1 + 1 To 8
                    it = NNelem(ie, i2)
                    nx = Math.Abs(Kcomp(ip) - Kcomp(it))
                    If nx > nbmax Then nbmax = nx
                Next i2
            Next i1
        Next ie
        mb = Ndim * (nbmax + 1)
    End Sub

    ''' <summary>
    ''' Sets mb to one more than the largest spread of free equation numbers within any single
    ''' element, which is the half band width of the assembled matrix. Restrained dofs (Lcomp 0) are
    ''' ignored. nxmin = 0 means "none seen yet", which works because free equations start at 1.
    ''' Example: an element with free equations 5, 6, 9 and 12 gives 12 − 5 = 7, so if that is the
    ''' largest spread, mb = 8. An element with every dof restrained contributes 0.
    ''' </summary>
    Private Sub BandWidth(ByRef mb As Integer)
        Dim ie, i1, ip, i, ibold, ibnew, nb, nbmax As Integer
        Dim nxold, nxmin, nxmax, nbx As Integer

        nbmax = 0
        For ie = 1 To Nelem
            nxmin = 0
            nxmax = 0
            For i1 = 1 To 8
                ip = NNelem(ie, i1)
                nb = Kcomp(ip)

                ' Lcomp is laid out node by node in renumbered order, so the dofs of renumbered
                ' node nb start after position Ndim·(nb − 1).
                nxold = Ndim * (nb - 1)
                For i = 1 To Ndim
                    nxold = nxold + 1
                    nbx = Lcomp(nxold)

                    If nbx <= 0 Then GoTo 370
                    If nxmin = 0 Then
                        nxmin = nbx
                        nxmax = nbx
                    Else
                        If nbx < nxmin Then
                            nxmin = nbx
                        ElseIf nbx > nxmax Then
                            nxmax = nbx
                        End If
                    End If
370:            Next i
            Next i1
            ibnew = nxmax - nxmin
            If ibnew > nbmax Then nbmax = ibnew
        Next ie
        mb = nbmax + 1
    End Sub

    ''' <summary>
    ''' Returns the angle of the vector (b1, b2), used as the phase of a complex value with real
    ''' part b1 and imaginary part b2. Atan of the ratio cannot tell opposite quadrants apart, so
    ''' Pai is added when b1 is negative. b1 = 0 is handled first to avoid dividing by zero, and (0,
    ''' 0) yields 0.
    ''' </summary>
    Private Sub CompAngle(ByVal b1 As Single, ByVal b2 As Single, ByRef theta As Single)

        If b1 = 0 Then
            If b2 = 0 Then
                theta = 0
            ElseIf b2 > 0 Then
                theta = Hpai
            Else
                theta = -Hpai
            End If
        Else
            theta = Math.Atan(b2 / b1)
            If b1 < 0 Then theta = theta + Pai
        End If
    End Sub

    ''' <summary>
    ''' Builds nodal eddy-current density and per-material totals for elements whose material has a
    ''' positive DataMat column 2. With C = Dpai·Cycle·column 2, each node gets C times the
    ''' imaginary potential in TUx and −C times the real potential in TUy, so TUx + j·TUy equals
    ''' −j·C·A. Values are averaged over the conducting elements that share the node. TUx and TUy
    ''' are re-created here, which discards the flux values VectorCalc left in them; the load
    ''' handler writes those out with ResFile3 first.
    ''' </summary>
    Private Sub EddyCurrent()
        Dim C, Qabs As Double
        Dim ie, i1, ip, it, k, k2, kmatc As Integer
        Dim nk As Double
        Dim uxr, uyi As Double

        ReDim TUx(Npoint)
        ReDim TUy(Npoint)
        ' WEddy starts from zero here, while Area, RIe and RIeb keep what InitialSet1 created and
        ' QintSet added.
        ReDim WEddy(Nmat)

        Application.DoEvents()
        k = 0
        For ie = 1 To Nelem
            kmatc = NumMat(ie)
            Qabs = DataMat(kmatc, 2)
            If Qabs > 0 Then
                C = Dpai * Cycle * Qabs
                For i1 = 1 To 8
                    it = NNelem(ie, i1)
                    ip = Kcomp(it)
                    ' Eddy-current dofs are stored in pairs per node, real first and then
                    ' imaginary, so renumbered node ip starts at 2·ip − 1.
                    k2 = 2 * ip - 1 'if nvar=8 !!!
                    uxr = Tf(Lcomp(k2))
                    uyi = Tf(Lcomp(k2 + 1))
                    TUx(ip) = TUx(ip) + C * uyi
                    TUy(ip) = TUy(ip) - C * uxr
                Next i1
                ' nk is reset for each element because ElemMatrixI adds to its dasum argument
                ' instead of overwriting it.
                nk = 0
                Call ElemMatrixI(ie, C, nk)
                Area(kmatc) = Area(kmatc) + nk
                ' Application.DoEvents runs once every hundred elements so the window keeps
                ' repainting during the long loop. The same counter pattern recurs in the other
                ' element loops.
                If k < 99 Then
                    k = k + 1
                Else
                    Application.DoEvents()
                    k = 0
                End If
            End If
        Next ie
        ' Nw is rebuilt to count only conducting elements per node, matching the elements that
        ' contributed above. Nodes with no conducting element keep a count of 0 and are left
        ' undivided.
        ReDim Nw(Npoint)
        For ie = 1 To Nelem
            kmatc = NumMat(ie)
            If DataMat(kmatc, 2) > 0 Then
                For i1 = 1 To 8
                    it = NNelem(ie, i1)
                    ip = Kcomp(it)
                    Nw(ip) = Nw(ip) + 1
                Next i1
            End If
        Next ie
        For ip = 1 To Npoint
            If Nw(ip) > 0 Then
                TUx(ip) = TUx(ip) / Nw(ip)
                TUy(ip) = TUy(ip) / Nw(ip)
            End If
        Next ip
    End Sub

    Private Sub ElecField(ByVal ie As Integer, ByVal k As Integer, ByRef hx As Double, ByRef hy As Double)
        '...... Constant electric field in an element

        Dim are, dxl, dyl, es, et, hxx, hyy, s, t As Double
        ' Returns, through hx and hy, the negative potential gradient of element ie at its node k,
        ' added to whatever the caller has already summed.
        Dim i, i1, ik, ip, it, j, j1, nz, nzz As Integer
        Dim DxT(9), DyT(9) As Double

        '.... Element matrix

        For i1 = 1 To 8
            ' nzz records the local position (1–8) of node k in element ie. It stays 0 when the
            ' element does not contain k, and then nothing is added to hx and hy. TE reads one dof
            ' per node, so this routine assumes one equation per node.
            ip = NNelem(ie, i1)
            If ip = k Then nzz = i1
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
            it = Kcomp(ip)
            TE(i1) = Tf(Lcomp(it))
        Next i1

        If nzz > 0 Then

            '.... Gauss quadrature

            nz = 0
            ' Evaluates the potential gradient at each of the Ngaus × Ngaus points. JacobElemC
            ' does not stop the program on a nonpositive Jacobian; it returns ik = −1 without
            ' recomputing Dx and Dy.
            For i = 1 To Ngaus
                s = PosGaus(i)
                For j = 1 To Ngaus
                    t = PosGaus(j)
                    nz = nz + 1

                    Call ShapeFunc(s, t)
                    Call JacobElemC(ie, nz, ik, are)

                    ' Finding the rate of voltage change (EX,EY)

                    es = 0
                    et = 0
                    For i1 = 1 To 8
                        es = es + Dx(i1) * TE(i1)
                        et = et + Dy(i1) * TE(i1)
                    Next i1
                    ' DxT and DyT are local and start at zero on each call, so these sums simply
                    ' store the per-point gradients.
                    DxT(nz) = DxT(nz) + es
                    DyT(nz) = DyT(nz) + et
                Next j
            Next i

            ' Finding the rate of charge at nodes

            hxx = 0
            hyy = 0
            ' Combines the nine point gradients with row nzz of Tr to get the gradient at node k,
            ' so this loop relies on Ngaus being 3. The results are subtracted because the field
            ' is the negative gradient, and hx, hy are added to rather than reset so the caller
            ' can sum over elements.
            For i1 = 1 To 9
                dxl = Tr(nzz, i1)
                hxx = hxx + dxl * DxT(i1)
                hyy = hyy + dxl * DyT(i1)
            Next i1
            hx = hx - hxx
            hy = hy - hyy
        End If
    End Sub

    ''' <summary>
    ''' Writes the Coulomb force on each point charge listed in KelecP and QelecP. For each charge
    ''' it sums the field at the charge's node from every element containing that node, divides by
    ''' the number of those elements, and multiplies by the charge value; the magnitude is printed
    ''' as well. Column headings use x, y for Ntype 2 and r, z otherwise.
    ''' </summary>
    Private Sub ElecForce()
        Dim Fmag, Fmax, Fx, Fy As Single
        Dim ie, i1, ic, icz, it As Integer
        Dim hx, hy, hxx, hyy As Double
        Dim cm As String
        If Ntype = 2 Then
            cm = "＜電荷番号, 節点番号, Ｆcx, Ｆcy, Ｆcall（絶対値）＞"
        Else
            cm = "＜電荷番号, 節点番号, Ｆcr, Ｆcz, Ｆcall（絶対値）＞"
        End If
        SwK.WriteLine("＊＊ 節点電荷が受けるクーロン力 ＊＊")
        SwK.WriteLine(cm)
        For ic = 1 To NelecP
            i1 = KelecP(ic)
            icz = 0
            hyy = 0
            hxx = 0
            For ie = 1 To Nelem
                For it = 1 To 8
                    ' The jump to 820 leaves only the inner node loop, so each element containing
                    ' the node contributes once and the element loop continues.
                    If NNelem(ie, it) = i1 Then
                        Call ElecField(ie, i1, hxx, hyy)
                        icz = icz + 1
                        GoTo 820
                    End If
                Next it
820:        Next ie
            ' icz turns the sum into an average. Example: two elements adding 3 and 5 to hxx give
            ' 8 / 2 = 4, which is then multiplied by the charge.
            hy = QelecP(ic) * hyy / icz
            hx = QelecP(ic) * hxx / icz

            Fmag = Math.Sqrt(hx * hx + hy * hy)
            cm = Space(6) & Str(ic) & ",  " & Str(i1)
            Fx = hx
            Fy = hy
            cm = cm & ",  " & Str(Fx) & ",  " & Str(Fy)
            cm = cm & ",  " & Str(Fmag)
            SwK.WriteLine(cm)
        Next ic
    End Sub

    ''' <summary>
    ''' Writes the total Coulomb force on each material with a nonzero DataMat column 2, integrating
    ''' column 2 times the negative potential gradient over that material's elements through
    ''' ElemMatrixQF. When no material has a nonzero column 2, it returns before writing any
    ''' heading.
    ''' </summary>
    Private Sub ElecForce2()
        Dim Fmag, Fmax, Fx, Fy As Single
        Dim ie, ic, kmatc As Integer
        Dim hx, hy As Double
        Dim cm As String
        Dim kz As Integer

        kz = 0
        For kmatc = 1 To Nmat
            If DataMat(kmatc, 2) <> 0 Then kz = 1
        Next kmatc
        If kz = 0 Then
            Exit Sub

        End If
        If Ntype = 2 Then
            cm = "＜材料番号, Ｆcvx, Ｆcvy, Ｆcvall（絶対値）＞"
        Else
            cm = "＜材料番号, Ｆcvr, Ｆcvz, Ｆcvall（絶対値）＞"
        End If
        SwK.WriteLine("-----------------------------------------------")
        SwK.WriteLine("＊＊ 電荷部が受けるクーロン力 ＊＊")
        SwK.WriteLine(cm)
        For kmatc = 1 To Nmat
            Fmag = DataMat(kmatc, 2)
            If Fmag = 0 Then GoTo 870
            hy = 0
            hx = 0
            Application.DoEvents()
            ic = 0
            For ie = 1 To Nelem
                If NumMat(ie) <> kmatc Then GoTo 860

                Call ElemMatrixQF(ie, Fmag, hx, hy)
                If ic < 99 Then
                    ic = ic + 1
                Else
                    Application.DoEvents()
                    ic = 0
                End If
860:        Next ie

            cm = Space(6) & Str(kmatc)
            Fx = hx
            Fy = hy
            cm = cm & ",  " & Str(Fx) & ",  " & Str(Fy)
            Fmag = Math.Sqrt(hx * hx + hy * hy)
            cm = cm & ",  " & Str(Fmag)
            SwK.WriteLine(cm)
870:    Next kmatc
    End Sub

    ''' <summary>
    ''' Builds the symmetric element matrix for the single-dof cases: the sum over Gauss points of
    ''' ac·(Dx(i)Dx(j) + Dy(i)Dy(j)) times the Jacobian and weights, and times Dpai·XG when Ntype is
    ''' 4. Only the upper triangle (i2 ≥ i1) is filled, which is all Store reads. It then lists in
    ''' NPrefer the equation number of each local dof, 0 when restrained, so Store can scatter Ek.
    ''' </summary>
    Private Sub ElemMatrix(ByVal ie As Integer, ByVal iter As Integer)
        Dim a1, ax, am, nz, nzz, kmat As Integer
        Dim i, i1, i2, ip, j, nx As Integer
        Dim ac, are, Coeff, dtw, s, t, tempb As Double
        For i1 = 1 To 8
            ip = NNelem(ie, i1)
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
            ' TE takes the nodal magnitude TUA from the previous VectorCalc, so JacobElem
            ' interpolates it into TG for StateCalc. On the first iteration TUA is all zeros, so
            ' the first segment of the material curve is used.
            TE(i1) = TUA(Kcomp(ip))
        Next i1
        ReDim Ek(Nvar, Nvar)
        kmat = NumMat(ie)
        ' For KindField 0 the coefficient is the constant DataMat column 1. For the magnetic cases
        ' it is recomputed at every Gauss point below.
        If KindField = 0 Then ac = DataMat(kmat, 1)
        '.... Gauss quadrature

        nz = 0
        For i = 1 To Ngaus
            s = PosGaus(i)
            For j = 1 To Ngaus
                t = PosGaus(j)
                nz = nz + 1
                Call ShapeFunc(s, t)
                Call JacobElem(ie, nz, are)
                Coeff = are * WeightG(i) * WeightG(j)
                If Ntype = 4 Then Coeff = Coeff * Dpai * XG(nz)
                ' Per-point coefficient: materials not flagged in Kmag take StateCalc's value at
                ' the previous magnitude, used as is for KindField 1 and inverted for KindField 2.
                ' Flagged materials use 1/Rmyu(KMenv, 0).
                If KindField > 0 Then
                    If Kmag(kmat) = 0 Then
                        tempb = TG(nz)
                        Call StateCalc(kmat, ac, tempb)
                        If KindField = 2 Then ac = 1 / ac
                    Else
                        ac = 1 / Rmyu(KMenv, 0)
                    End If
                End If
                For i1 = 1 To 8
                    For i2 = i1 To 8
                        dtw = Dx(i1) * Dx(i2) + Dy(i1) * Dy(i2)
                        ' In the axisymmetric vector-potential case, the term Ni·Nj/XG² is added
                        ' to the gradient product.
                        If KindField = 2 And Ntype = 4 Then _
                          dtw = dtw + Shape(i1) * Shape(i2) / XG(nz) ^ 2
                        Ek(i1, i2) = Ek(i1, i2) + ac * dtw * Coeff
                    Next i2
                Next i1
            Next j
        Next i

        nzz = 0
        ' NPrefer is ordered node by node and, within a node, component by component, matching the
        ' row order of Ek.
        For i1 = 1 To 8
            ip = Kcomp(NNelem(ie, i1))
            nx = Ndim * (ip - 1)
            For i = 1 To Ndim
                nzz = nzz + 1
                nx = nx + 1
                NPrefer(nzz) = Lcomp(nx)
            Next i
        Next i1

    End Sub

    ''' <summary>
    ''' Builds the full eddy-current element matrix, with local rows and columns interleaved as
    ''' real, imaginary per node. The real–real and imaginary–imaginary blocks get (1/DataMat column
    ''' 1) times the gradient product, plus Ni·Nj/XG² for Ntype 4. The cross blocks get −C·Ni·Nj in
    ''' real rows and imaginary columns and +C·Ni·Nj in the opposite block, with C =
    ''' Dpai·Cycle·DataMat column 2. That sign pattern makes the matrix nonsymmetric, which is why
    ''' StoreA and the A solvers are used.
    ''' </summary>
    Private Sub ElemMatrixC(ByVal ie As Integer)
        Dim C, C1, ac, dtw As Double
        Dim i, i1In, i1, i2, ax, am, nbx, nz, kg, kmati, kz As Integer
        Dim ip, j, nx, nzz As Integer
        Dim are, Coeff, s, t As Double

        For i1 = 1 To 8
            ip = NNelem(ie, i1)
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
        Next i1

        ReDim Ek(Nvar, Nvar)

        kmati = NumMat(ie)
        ac = 1 / DataMat(kmati, 1)
        C = Dpai * Cycle * DataMat(kmati, 2)

        '.... Gauss quadrature

        kg = 0
        For i1In = 1 To Ngaus
            s = PosGaus(i1In)
            For j = 1 To Ngaus
                t = PosGaus(j)
                kg = kg + 1
                Call ShapeFunc(s, t)
                Call JacobElem(ie, kg, are)
                Coeff = are * WeightG(i1In) * WeightG(j)
                If Ntype = 4 Then Coeff = Coeff * Dpai * XG(kg)

                For i1 = 1 To 8
                    ' C1 folds C, Shape(i1) and the point weight together, so the coupling entries
                    ' only need the extra Shape(i2) factor.
                    C1 = C * Shape(i1) * Coeff
                    nz = 2 * i1 - 1
                    For i2 = 1 To 8
                        dtw = Dx(i1) * Dx(i2) + Dy(i1) * Dy(i2)
                        If Ntype = 4 Then dtw = dtw + Shape(i1) * Shape(i2) / XG(kg) ^ 2
                        dtw = ac * dtw * Coeff
                        nbx = 2 * i2 - 1
                        Ek(nz, nbx) = Ek(nz, nbx) + dtw
                        Ek(nz + 1, nbx + 1) = Ek(nz + 1, nbx + 1) + dtw
                        Ek(nz, nbx + 1) = Ek(nz, nbx + 1) - C1 * Shape(i2)
                        Ek(nz + 1, nbx) = Ek(nz + 1, nbx) + C1 * Shape(i2)
                    Next i2
                Next i1
            Next j
        Next i1In

        nzz = 0
        For i1 = 1 To 8
            ip = Kcomp(NNelem(ie, i1))
            nx = Ndim * (ip - 1)
            For i = 1 To Ndim
                nzz = nzz + 1
                nx = nx + 1
                NPrefer(nzz) = Lcomp(nx)
            Next i
        Next i1
    End Sub

    ''' <summary>
    ''' Adds one element's share of the Lorentz force for a uniform out-of-plane current density
    ''' rjb. The nodal TUx and TUy are interpolated to each Gauss point, then fy += rjb·TUx·dA and
    ''' fx −= rjb·TUy·dA, which are the in-plane components of (rjb·ẑ) × (TUx, TUy). dA includes
    ''' Dpai·XG for Ntype 4. fx and fy accumulate, so the caller zeros them for each material.
    ''' </summary>
    Private Sub ElemMatrixF(ByVal ie As Integer, ByRef fx As Double, ByRef fy As Double, ByVal rjb As Single)
        Dim ed, e1, e2, e1x, e2y As Double
        Dim ub(8), vb(8) As Single
        Dim i1, i, j, ic, k, ip, it As Integer
        Dim fyt, fxt As Double
        Dim are, Coeff, s, t As Double

        For it = 1 To 8
            ip = NNelem(ie, it)
            XE(it) = X(ip)
            YE(it) = Y(ip)
            k = Kcomp(ip)
            ub(it) = TUx(k)
            vb(it) = TUy(k)
        Next it
        ic = 0
        For i = 1 To Ngaus
            s = PosGaus(i)
            For j = 1 To Ngaus
                t = PosGaus(j)
                ic = ic + 1
                '...... Heart of the element matrix

                Call ShapeFunc(s, t)
                Call JacobElem(ie, ic, are)
                Coeff = are * WeightG(i) * WeightG(j)
                If Ntype = 4 Then Coeff = Coeff * Dpai * XG(ic)
                e1x = 0
                e1 = 0
                For it = 1 To 8
                    e1x = e1x + Shape(it) * ub(it)
                    e1 = e1 + Shape(it) * vb(it)
                Next it
                fyt = rjb * e1x * Coeff
                fxt = rjb * e1 * Coeff
                fy = fy + fyt
                fx = fx - fxt
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Per-element eddy totals at each Gauss point: current as J times the weighted area, and loss
    ''' as J²·dA/σ. The loss is multiplied by 2πr when axisymmetric; Ak stays 1 for planar runs, giving
    ''' values per unit thickness. dasum gets the plain area.
    ''' </summary>
    Private Sub ElemMatrixI(ByVal ie As Integer, ByVal coeff As Double, ByRef dasum As Double)
        Dim Re, RIm, RRe, Om As Double
        Dim ic, dtw, tempb As Double
        Dim i, i1, ix, jx, nz, kmat As Integer
        Dim ip, j As Integer
        Dim Ak, cw, s, t As Double

        For i1 = 1 To 8
            ip = NNelem(ie, i1)
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
            ' The real and imaginary potential of each node go into TE and TEb, which JacobElem
            ' interpolates into TG and TGb at each point.
            ix = 2 * Kcomp(ip) - 1
            TE(i1) = Tf(Lcomp(ix))
            TEb(i1) = Tf(Lcomp(ix + 1))
        Next i1
        kmat = NumMat(ie)
        Om = DataMat(kmat, 2)
        '.... Gauss quadrature

        nz = 0
        Ak = 1
        For i = 1 To Ngaus
            s = PosGaus(i)
            For j = 1 To Ngaus
                t = PosGaus(j)
                nz = nz + 1
                Call ShapeFunc(s, t)
                ' The Jacobian determinant comes back in ic, which is a Double here; multiplied by
                ' the two weights it gives cw, the plain area of the point's cell.
                Call JacobElem(ie, nz, ic)
                cw = ic * WeightG(i) * WeightG(j)
                dasum = dasum + cw
                If Ntype = 4 Then Ak = Dpai * XG(nz)
                ' Om is the material's DataMat column 2, which is positive because EddyCurrent
                ' only calls this routine then. Re + j·RIm equals −j·coeff·(TG + j·TGb)·cw, and
                ' Ak·|Re + j·RIm|²/(Om·cw) is added as loss. Example: coeff 10, TGb 0.5, TG 0, cw
                ' 0.01, Om 2 and Ak 1 give Re = 0.05, dtw = 50 and a loss of 50 × 0.0025 = 0.125,
                ' equal to (10·0.5)²·0.01/2.
                dtw = Ak / (Om * cw)
                Re = coeff * TGb(nz) * cw
                RIm = -coeff * TG(nz) * cw
                WEddy(kmat) = WEddy(kmat) + dtw * (Re * Re + RIm * RIm)
                RIe(kmat) = RIe(kmat) + Re
                RIeb(kmat) = RIeb(kmat) + RIm
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Adds one element's share of the force on a uniform charge density qb: −qb times the
    ''' potential gradient, integrated with the Jacobian and Gauss weights, and with Dpai·XG for
    ''' Ntype 4. fx and fy accumulate across calls. TE reads one dof per node.
    ''' </summary>
    Private Sub ElemMatrixQF(ByVal ie As Integer, ByVal qb As Single, ByRef fx As Double, ByRef fy As Double)
        Dim de, ed As Double
        Dim ic, i, i1, i2, it, ite As Integer
        Dim ip, i1In, j As Integer
        Dim [is], Coeff, s, t As Double

        '...... Vector norm at corners of an element

        For i1 = 1 To 8
            ' Loads node coordinates and potentials for the element before ShapeFunc and JacobElem
            ' read them.
            ip = NNelem(ie, i1)
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
            ite = Kcomp(ip)
            TE(i1) = Tf(Lcomp(ite))
        Next i1

        '.... Gauss quadrature

        ic = 0
        For i1In = 1 To Ngaus
            s = PosGaus(i1In)
            For j = 1 To Ngaus
                t = PosGaus(j)
                ic = ic + 1

                Call ShapeFunc(s, t)
                Call JacobElem(ie, ic, [is])
                Coeff = [is] * WeightG(i1In) * WeightG(j)
                If Ntype = 4 Then Coeff = Coeff * Dpai * XG(ic)
                de = 0
                ed = 0
                For i1 = 1 To 8
                    de = de + Dx(i1) * TE(i1)
                    ed = ed + Dy(i1) * TE(i1)
                Next i1
                fx = fx - qb * de * Coeff
                fy = fy - qb * ed * Coeff
            Next j
        Next i1In
    End Sub

    ''' <summary>
    ''' Adds this element's nodal field vectors into TUx and TUy, and into the imaginary TUxb and
    ''' TUyb for KindField 3. The potential gradient is evaluated at the nine Gauss points, scaled
    ''' by ep2, and carried to each node with the weights in row i2 of Tr. For KindField 0 and 1 the
    ''' vector is minus the scaled gradient; for 2 and 3 it is the rotated gradient (∂A/∂y, −∂A/∂x).
    ''' VectorCalc then divides the sums by Nw, averaging neighbouring elements.
    ''' </summary>
    Private Sub ElemMatrixV(ByVal ie As Integer)
        Dim dta, dtr, dtb, dtz, ep1, ep2, er1, er2 As Double
        Dim etr, etz, ezr, ezz As Double
        Dim ikmat As Integer
        Dim i, i1, i2, i1In, j, ic, ip, it As Integer
        Dim Degree, ak, s, t, tempb As Double
        Dim Td(9), TDb(9), Tu(9), Tv(9), TEp(9), TEpb(9) As Double


        '...... Vector norm at corners of an element

        For i1 = 1 To 8
            ip = NNelem(ie, i1)
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
            ' In the single-dof cases the potential comes from Tf. For the magnetic cases the
            ' previous magnitude TUA also goes into TEb, so JacobElemC yields it as TGb. The eddy
            ' case reads the real and imaginary dofs instead.
            If KindField < 3 Then
                it = Kcomp(ip)
                TE(i1) = Tf(Lcomp(it))
                If KindField > 0 Then TEb(i1) = TUA(it)
            Else
                it = Ndim * (Kcomp(ip) - 1) + 1
                TE(i1) = Tf(Lcomp(it))
                TEb(i1) = Tf(Lcomp(it + 1))
            End If
        Next i1
        ikmat = NumMat(ie)
        ' ep2 is DataMat column 1 for KindField 0 and 1 otherwise. KindField 1 then overwrites it
        ' at each point from StateCalc, using the previous magnitude.
        If KindField > 0 Then
            ep2 = 1
        Else
            ep2 = DataMat(ikmat, 1)
        End If

        '.... Gauss quadrature

        ic = 0
        For i1In = 1 To Ngaus
            s = PosGaus(i1In)
            For j = 1 To Ngaus
                t = PosGaus(j)
                ic = ic + 1

                Call ShapeFunc(s, t)
                Call JacobElemC(ie, ic, ip, ak)

                dta = 0
                dtr = 0
                dtb = 0
                dtz = 0
                For i1 = 1 To 8
                    dta = dta + Dx(i1) * TE(i1)
                    dtr = dtr + Dy(i1) * TE(i1)
                    If KindField = 3 Then
                        dtb = dtb + Dx(i1) * TEb(i1)
                        dtz = dtz + Dy(i1) * TEb(i1)
                    End If
                Next i1
                If KindField = 1 Then
                    tempb = TGb(ic)
                    Call StateCalc(ikmat, ep2, tempb)
                End If
                dta = dta * ep2
                dtr = dtr * ep2
                Td(ic) = Td(ic) + dta
                Tu(ic) = Tu(ic) + dtr
                TDb(ic) = TDb(ic) + dtb
                Tv(ic) = Tv(ic) + dtz
            Next j
        Next i1In

        '.... Vector norm (Ex,Ey) at nodes

        i1 = 0
        For i2 = 1 To 8
            er1 = 0
            er2 = 0
            ezr = 0
            ezz = 0
            ' Row i2 of Tr weights nine point values, so this loop also assumes Ngaus = 3.
            For i1In = 1 To 9
                dta = Tr(i2, i1In)
                er1 = er1 + dta * Td(i1In)
                er2 = er2 + dta * Tu(i1In)
                ezr = ezr + dta * TDb(i1In)
                ezz = ezz + dta * Tv(i1In)
            Next i1In
            ic = Kcomp(NNelem(ie, i2))
            If KindField < 2 Then
                TUx(ic) = TUx(ic) - er1
                TUy(ic) = TUy(ic) - er2
            Else
                TUx(ic) = TUx(ic) + er2
                TUy(ic) = TUy(ic) - er1
                If KindField = 3 Then
                    TUxb(ic) = TUxb(ic) + ezz
                    TUyb(ic) = TUyb(ic) - ezr
                End If
            End If
        Next i2
    End Sub

    ''' <summary>
    ''' Axisymmetric counterpart of ElemMatrixV, used by VectorCalc when Ntype is not 2 and
    ''' KindField is 2 or 3. It adds TG/XG (and TGb/XG for the imaginary part) to the x-derivative
    ''' before rotating, so the second component becomes −(∂A/∂x + A/XG). It uses JacobElem, which
    ''' stops the program on a nonpositive Jacobian. Per-point vectors go into Td and Tv (real) and
    ''' Tu and TDb (imaginary), then are carried to the nodes with Tr.
    ''' </summary>
    Private Sub ElemMatrixVR(ByVal ie As Integer)
        Dim dta, dtr, dtb, dtz, ep1, ep2, er1, er2 As Double
        Dim etr, etz, ezr, ezz As Double
        Dim ikmat As Integer
        Dim i, i1, i2, i1In, j, ic, ip, it As Integer
        Dim ar2, s, t, tempb As Double
        Dim Td(9), TDb(9), Tu(9), Tv(9), TEp(9), TEpb(9) As Double


        '...... Vector norm at corners of an element

        For i1 = 1 To 8
            ip = NNelem(ie, i1)
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
            If KindField < 3 Then
                it = Kcomp(ip)
                TE(i1) = Tf(Lcomp(it))
                If KindField > 0 Then TEb(i1) = TUA(it)
            Else
                it = Ndim * (Kcomp(ip) - 1) + 1
                TE(i1) = Tf(Lcomp(it))
                TEb(i1) = Tf(Lcomp(it + 1))
            End If
        Next i1
        ikmat = NumMat(ie)
        If KindField > 0 Then
            ep2 = 1
        Else
            ep2 = DataMat(ikmat, 1)
        End If

        '.... Gauss quadrature

        ic = 0
        For i1In = 1 To Ngaus
            s = PosGaus(i1In)
            For j = 1 To Ngaus
                t = PosGaus(j)
                ic = ic + 1

                Call ShapeFunc(s, t)
                Call JacobElem(ie, ic, ar2)

                dta = 0
                dtr = 0
                dtb = 0
                dtz = 0
                For i1 = 1 To 8
                    dta = dta + Dx(i1) * TE(i1)
                    dtr = dtr + Dy(i1) * TE(i1)
                    If KindField = 3 Then
                        dtb = dtb + Dx(i1) * TEb(i1)
                        dtz = dtz + Dy(i1) * TEb(i1)
                    End If
                Next i1
                If KindField > 1 And Ntype = 4 Then
                    dta = dta + TG(ic) / XG(ic)
                    If KindField = 3 Then dtb = dtb + TGb(ic) / XG(ic)
                End If
                If KindField = 1 Then
                    tempb = TGb(ic)
                    Call StateCalc(ikmat, ep2, tempb)
                End If
                dta = dta * ep2
                dtr = dtr * ep2
                If KindField < 2 Then
                    Td(ic) = Td(ic) - dta
                    Tv(ic) = Tv(ic) - dtr
                Else
                    Td(ic) = Td(ic) + dtr
                    Tv(ic) = Tv(ic) - dta
                    If KindField = 3 Then
                        Tu(ic) = Tu(ic) + dtz
                        TDb(ic) = TDb(ic) - dtb
                    End If
                End If
            Next j
        Next i1In

        '.... Vector norm (Ex,Ey) at nodes

        For i2 = 1 To 8
            er1 = 0
            er2 = 0
            ezr = 0
            ezz = 0
            For i1In = 1 To 9
                dta = Tr(i2, i1In)
                er1 = er1 + dta * Td(i1In)
                er2 = er2 + dta * Tv(i1In)
                If KindField = 3 Then
                    ezr = ezr + dta * Tu(i1In)
                    ezz = ezz + dta * TDb(i1In)
                End If
            Next i1In
            ic = Kcomp(NNelem(ie, i2))
            TUx(ic) = TUx(ic) + er1
            TUy(ic) = TUy(ic) + er2
            If KindField = 3 Then
                TUxb(ic) = TUxb(ic) + ezr
                TUyb(ic) = TUyb(ic) + ezz
            End If
        Next i2
    End Sub

    ''' <summary>
    ''' Returns, for one element, its plain area in dasum and the sums of TGb·dA·Ak and −TG·dA·Ak in
    ''' dep and depb. These are the real and imaginary parts of −j times the integral of the complex
    ''' potential, with Ak equal to 1 for planar runs and Dpai·XG for Ntype 4. Unlike ElemMatrixI,
    ''' it resets its outputs, so Impedance adds them into the material totals.
    ''' </summary>
    Private Sub ElemMatrixZ(ByVal ie As Integer, ByRef dasum As Double, ByRef dep As Double, ByRef depb As Double)
        Dim ed, cn1, cn2 As Double
        Dim ic, dtw, tempb As Double
        Dim i, i1, i2, ix, nz, kmat As Integer
        Dim ip, j As Integer
        Dim Ak, Coeff, s, t As Double

        For i1 = 1 To 8
            ip = NNelem(ie, i1)
            XE(i1) = X(ip)
            YE(i1) = Y(ip)
            ix = 2 * Kcomp(ip) - 1
            TE(i1) = Tf(Lcomp(ix))
            TEb(i1) = Tf(Lcomp(ix + 1))
        Next i1

        dasum = 0
        dep = 0
        depb = 0
        nz = 0
        Ak = 1
        For i = 1 To Ngaus
            s = PosGaus(i)
            For j = 1 To Ngaus
                t = PosGaus(j)
                nz = nz + 1

                Call ShapeFunc(s, t)
                Call JacobElem(ie, nz, ic)
                Coeff = ic * WeightG(i) * WeightG(j)
                dasum = dasum + Coeff
                If Ntype = 4 Then Ak = Dpai * XG(nz)
                cn1 = TGb(nz) * Coeff
                cn2 = -TG(nz) * Coeff
                dep = dep + cn1 * Ak
                depb = depb + cn2 * Ak
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Writes the Lorentz force on each material whose DataMat column 1 is nonzero. It sums
    ''' ElemMatrixF over that material's elements, using column 1 as the current density and TUx,
    ''' TUy from the last VectorCalc. Fo is a Single, so column 1 is rounded to single precision
    ''' first, and a value that rounds to 0 skips the material.
    ''' </summary>
    Private Sub ForceCalc()
        Dim cm As String
        Dim W As Double
        Dim Fo As Single
        Dim ie, ic, kmat As Integer
        Dim hx, hy As Double
        If Ntype = 2 Then
            cm = "＜材料番号、Ｆx、Ｆy、Ｆall（絶対値）＞"
        Else
            cm = "＜材料番号、Ｆr、Ｆz、Ｆall（絶対値）＞"
        End If
        SwK.WriteLine("＊＊ 電流部が受けるローレンツ力 ＊＊")
        SwK.WriteLine(cm)
        For kmat = 1 To Nmat
            Fo = DataMat(kmat, 1)
            If Fo = 0 Then GoTo 850
            hx = 0
            hy = 0
            Application.DoEvents()
            ic = 0
            For ie = 1 To Nelem
                If NumMat(ie) <> kmat Then GoTo 840
                Call ElemMatrixF(ie, hx, hy, Fo)
                If ic < 99 Then
                    ic = ic + 1
                Else
                    Application.DoEvents()
                    ic = 0
                End If
840:        Next ie
            W = Math.Sqrt(hx * hx + hy * hy)
            cm = Space(6) & Str(kmat)
            cm = cm & ",  " & Str(CSng(hx)) & ",  " & Str(CSng(hy))
            cm = cm & ",  " & Str(CSng(W))
            SwK.WriteLine(cm)
850:    Next kmat
    End Sub

    ''' <summary>
    ''' Measures convergence: bb is the largest absolute change of any equation between Tf and
    ''' TfOld, and bba is EpsCalc times the largest absolute value in Tf. The load handler treats
    ''' bba ≥ bb as converged. Example: with a largest |Tf| of 2 and EpsCalc 0.001, a largest change
    ''' of 0.0015 passes the 0.002 threshold. TfOld exists only when NKmax &gt; 1.
    ''' </summary>
    Private Sub FluctCheck(ByRef bb As Double, ByRef bba As Double)
        Dim bd, bm, bx As Double
        Dim i As Integer

        bm = 0
        bb = 0
        For i = 1 To Neff
            bd = Math.Abs(Tf(i))
            bx = Math.Abs(Tf(i) - TfOld(i))
            If bd > bm Then bm = bd
            If bx > bb Then bb = bx
        Next i
        bba = bm * EpsCalc
    End Sub

    ''' <summary>
    ''' Adds prescribed normal-flux sources on boundary sides to the right-hand side. Each side has
    ''' three nodes Kpflux(i, 1..3). For a nonzero Pnorm, the integral of −Pnorm·Ni along the side
    ''' goes into the first dof of each node, with SideJacob supplying the weighted length element.
    ''' SideJacob overwrites Shape and Ds, so this must not run between ShapeFunc and JacobElem of
    ''' an element routine.
    ''' </summary>
    Private Sub FluxSet()
        Dim fl As Double
        Dim i, i1, ip, it, kg As Integer
        Dim [is] As Double

        For i = 1 To Nflux
            For i1 = 1 To 3
                ip = Kpflux(i, i1)
                XE(i1) = X(ip)
                YE(i1) = Y(ip)
            Next i1
            If Pnorm(i) <> 0 Then
                fl = Pnorm(i)
                For kg = 1 To Ngaus
                    Call SideJacob(kg, [is])
                    For i1 = 1 To 3
                        ip = Kpflux(i, i1)
                        it = Ndim * (Kcomp(ip) - 1) + 1
                        Tf(Lcomp(it)) = Tf(Lcomp(it)) - fl * Shape(i1) * [is]
                    Next i1
                Next kg
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Computes per-material impedance data for materials with a nonzero DataMat column 3. The
    ''' ElemMatrixZ integrals are summed per material, then multiplied by Dpai·Cycle and divided by
    ''' the accumulated Area.
    ''' </summary>
    Private Sub Impedance()
        Dim ac, du As Double
        Dim i, kc, kmat, ie As Integer
        Dim dasum, dep, depb As Double
        ac = Dpai * Cycle
        Application.DoEvents()
        kc = 0
        For ie = 1 To Nelem
            kmat = NumMat(ie)
            ' The jump lands on the progress counter, so skipped elements still count toward the
            ' DoEvents cadence.
            If DataMat(kmat, 3) = 0 Then GoTo 840
            Call ElemMatrixZ(ie, dasum, dep, depb)
            Area(kmat) = Area(kmat) + dasum
            RImp(kmat) = RImp(kmat) + dep
            RImpb(kmat) = RImpb(kmat) + depb
840:        If kc < 99 Then
                kc = kc + 1
            Else
                Application.DoEvents()
                kc = 0
            End If
        Next ie
        For i = 1 To Nmat
            If DataMat(i, 3) <> 0 Then
                RImp(i) = ac * RImp(i) / Area(i)
                RImpb(i) = ac * RImpb(i) / Area(i)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Prepares per-run sizes and the dof-to-equation map. It sets Nvar and Nall, flags Kmag
    ''' materials, counts element use per renumbered node into Nw, optionally marks outer nodes to
    ''' hold at zero, then numbers every free dof consecutively in Lcomp, giving Neff. It must run
    ''' after Kcomp is final, because Nw and Lcomp are indexed through it, and before BandWidth and
    ''' InitialSet2, which read Lcomp.
    ''' </summary>
    Private Sub InitialSet1()
        Dim jb(3) As Integer
        Dim nsave() As Integer
        Dim ip, [is], i1, ik, minA As Integer
        Dim nbx, nyt, nz As Integer
        Dim i, ie As Integer
        Nvar = Ndim * 8
        Nall = Ndim * Npoint
        ReDim NPrefer(Nvar)
        ReDim Nw(Npoint), Kmag(Nmat)

        If KindField = 2 Then
            For i = 1 To Nmat
                If DataMat(i, 2) <> 0 Or DataMat(i, 3) <> 0 Then
                    Kmag(i) = 1 ' magnetic body
                End If
            Next
        End If
        If KindField = 3 Then ' eddy current field
            ReDim Area(Nmat), RImp(Nmat), RImpb(Nmat)
            ReDim RIe(Nmat), RIeb(Nmat)
        End If

        For ie = 1 To Nelem
            For i1 = 1 To 8
                ip = Kcomp(NNelem(ie, i1))
                Nw(ip) = Nw(ip) + 1
            Next i1
        Next ie
        NboundA = 0
        ' With KindBound 0, every node on a side whose KSelem entry is 0 after InnerCheck is
        ' marked. Nodes with an explicit restraint or on a flux side are then unmarked, and for
        ' Ntype 4 so are nodes with near-zero X. The nodes still marked are held at zero through
        ' NrestA.
        If KindBound = 0 Then
            ReDim KdrawElem(Nelem), KSelem(Nelem, 4)
            For ie = 1 To Nelem
                KdrawElem(ie) = 1
            Next
            Call InnerCheck(1, Nelem)

            ReDim nsave(Npoint)
            For ie = 1 To Nelem
                For [is] = 1 To 4
                    If KSelem(ie, [is]) = 0 Then
                        Call SideSet(ie, [is], jb)
                        For i1 = 1 To 3
                            nz = jb(i1)
                            nsave(nz) = 1
                        Next i1
                    End If
                Next [is]
            Next ie
            If Nbound > 0 Then
                For i = 1 To Nbound
                    nz = Nrest(i)
                    nsave(nz) = 0
                Next i
            End If
            If Nflux > 0 Then
                For i = 1 To Nflux
                    For i1 = 1 To 3
                        nz = Kpflux(i, i1)
                        nsave(nz) = 0
                    Next i1
                Next i
            End If
            If Ntype = 4 Then Call RestRTreat(nsave)
            For i = 1 To Npoint
                If nsave(i) > 0 Then NboundA = NboundA + 1
            Next i
            If NboundA > 0 Then
                ReDim NrestA(NboundA)
                nz = 0
                For i = 1 To Npoint
                    If nsave(i) > 0 Then
                        nz = nz + 1
                        NrestA(nz) = i
                    End If
                Next i

            End If
        End If
        ' Every dof starts as free (1). Restraints with Jrest > 0 and a zero value remove the dof
        ' entirely, both real and imaginary in the eddy case. Nonzero values keep their equation
        ' and are imposed later by RestCond or RestCondA.
        ReDim Lcomp(Nall)
        For i = 1 To Nall
            Lcomp(i) = 1
        Next i

        If Nbound > 0 Then
            For i = 1 To Nbound
                If Jrest(i) > 0 And Vrest(i) = 0 Then
                    nyt = Kcomp(Nrest(i))
                    If KindField < 3 Then
                        Lcomp(nyt) = 0
                    Else
                        nyt = 2 * nyt
                        Lcomp(nyt - 1) = 0
                        Lcomp(nyt) = 0
                    End If
                End If
            Next i
        End If
        If NboundA > 0 Then
            For i = 1 To NboundA
                nyt = Kcomp(NrestA(i))
                If KindField < 3 Then
                    Lcomp(nyt) = 0
                Else
                    nyt = 2 * nyt
                    Lcomp(nyt - 1) = 0
                    Lcomp(nyt) = 0
                End If
            Next i
        End If
        ' Free dofs are renumbered 1..Neff in Lcomp order. Example: Lcomp 1, 0, 1, 1, 0 becomes 1,
        ' 0, 2, 3, 0 with Neff = 3.
        Neff = 0
        For i = 1 To Nall
            If Lcomp(i) > 0 Then
                Neff = Neff + 1
                Lcomp(i) = Neff
            End If
        Next i
        ' Tf has a slot 0 that collects source terms aimed at removed dofs. TfOld and TfOldx exist
        ' only for iterative runs.
        ReDim Tf(Neff), TUA(Npoint)
        If NKmax > 1 Then
            ReDim TfOld(Neff), TfOldx(Neff)
        End If

    End Sub

    ''' <summary>
    ''' Builds the symmetric profile layout. For each renumbered node with a free dof, it finds the
    ''' lowest renumbered node sharing an element with it and takes k, the first free equation at or
    ''' after that node. Each free equation nbx of the node gets column height nbx − k + 1, and
    ''' Idiag is the running total, so each column ends at its diagonal. Example: heights 1, 2, 3
    ''' give Idiag 1, 3, 6 and NumEff 6, with entry (row r, column c) at Idiag(c) − c + r.
    ''' </summary>
    Private Sub InitialSet2(ByVal mb As Integer)
        Dim ib(), lx, ie, i1, nbx, k, i, ixb, kk As Integer
        Dim ip, llm, lxx, nz, nyt As Integer
        ReDim ib(Npoint)

        NumEff = 0

        For ip = 1 To Npoint
            llm = 0
            lxx = Ndim * (ip - 1)
            For k = 1 To Ndim
                nz = lxx + k
                If Lcomp(nz) > 0 Then
                    llm = 1
                    GoTo 810
                End If
            Next k
810:        If llm > 0 Then
                ' ib marks renumbered nodes up to ip that appear in any element containing node
                ' KRcomp(ip). Only positions up to ip matter, because the profile stores the rows
                ' above the diagonal.
                For i = 1 To ip
                    ib(i) = 0
                Next i
                ' KRcomp gives the original node at renumbered position ip, which is the numbering
                ' NNelem uses.
                nz = KRcomp(ip)
                For ie = 1 To Nelem
                    llm = 0
                    For i1 = 1 To 8
                        If NNelem(ie, i1) = nz Then
                            llm = 1
                            GoTo 51
                        End If
                    Next i1
51:                 If llm > 0 Then
                        For i1 = 1 To 8
                            ixb = Kcomp(NNelem(ie, i1))
                            If ixb <= ip Then ib(ixb) = 1
                        Next i1
                    End If
                Next ie

                lx = 0
                For i = 1 To ip
                    If ib(i) > 0 Then
                        lx = i
                        GoTo 61
                    End If
                Next i
61:             k = 0
                ' k is the first free equation at or after the lowest neighbouring node. Equations
                ' follow renumbered order, so no equation of a neighbour is smaller.
                For i = lx To ip
                    lxx = Ndim * (i - 1)
                    For kk = 1 To Ndim
                        If Lcomp(lxx + kk) > 0 Then
                            k = Lcomp(lxx + kk)
                            GoTo 62
                        End If
                    Next kk
62:                 If k > 0 Then Exit For
                Next i
                lxx = Ndim * (ip - 1)
                For kk = 1 To Ndim
                    nbx = Lcomp(lxx + kk)
                    If nbx > 0 Then
                        nyt = nbx - k + 1
                        NumDiag(nbx) = nyt
                        NumEff = NumEff + nyt
                        Idiag(nbx) = NumEff
                    End If
                Next kk
            End If
        Next ip

        ' If Tk cannot be allocated, a message is shown and the program stops.
        Try
            ReDim Tk(NumEff)
        Catch
            MsgBox("ＦＥＭ行列のメモリーを確保できません！", , "メモリー不足")
            End
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same heights as InitialSet2, but each equation also reserves nyt − 1 slots after
    ''' its diagonal for the upper-triangle entries of the nonsymmetric eddy matrix. Idiag(i) − d
    ''' then holds entry (i, i − d), and Idiag(i) + d holds (i − d, i). Example: heights 1 and 2
    ''' give Idiag(1) = 1 and Idiag(2) = 3, with (2, 1) at 2, (1, 2) at 4, and NumEff 4.
    ''' </summary>
    Private Sub InitialSet2A(ByVal mb As Integer)
        Dim ib(), lx, ie, i1, nbx, k, i, ixb, kk As Integer
        Dim ip, llm, lxx, nz, nyt As Integer
        ReDim ib(Npoint)

        NumEff = 0

        For ip = 1 To Npoint
            llm = 0
            lxx = Ndim * (ip - 1)
            For k = 1 To Ndim
                nz = lxx + k
                If Lcomp(nz) > 0 Then
                    llm = 1
                    GoTo 810
                End If
            Next k
810:        If llm > 0 Then
                For i = 1 To ip
                    ib(i) = 0
                Next i
                nz = KRcomp(ip)
                For ie = 1 To Nelem
                    llm = 0
                    For i1 = 1 To 8
                        If NNelem(ie, i1) = nz Then
                            llm = 1
                            GoTo 51
                        End If
                    Next i1
51:                 If llm > 0 Then
                        For i1 = 1 To 8
                            ixb = Kcomp(NNelem(ie, i1))
                            If ixb <= ip Then ib(ixb) = 1
                        Next i1
                    End If
                Next ie

                lx = 0
                For i = 1 To ip
                    If ib(i) > 0 Then
                        lx = i
                        GoTo 61
                    End If
                Next i
61:             k = 0
                For i = lx To ip
                    lxx = Ndim * (i - 1)
                    For kk = 1 To Ndim
                        If Lcomp(lxx + kk) > 0 Then
                            k = Lcomp(lxx + kk)
                            GoTo 62
                        End If
                    Next kk
62:                 If k > 0 Then Exit For
                Next i
                lxx = Ndim * (ip - 1)
                For kk = 1 To Ndim
                    nbx = Lcomp(lxx + kk)
                    If nbx > 0 Then
                        nyt = nbx - k + 1
                        NumDiag(nbx) = nyt
                        NumEff = NumEff + nyt
                        Idiag(nbx) = NumEff
                        ' The extra nyt − 1 places after the diagonal hold the part of column nbx
                        ' above row nbx.
                        NumEff = NumEff + nyt - 1
                    End If
                Next kk
            End If
        Next ip
        Try
            ReDim Tk(NumEff)
        Catch
            MsgBox("ＦＥＭ行列のメモリーを確保できません！", , "メモリー不足")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Must follow ShapeFunc for the same point, with XE, YE, TE and TEb already loaded for the
    ''' element. It stores the point's coordinates and interpolated TE, TEb values in slot kg, forms
    ''' the Jacobian determinant dj, and converts Ds, Dt into global derivatives Dx, Dy with the
    ''' inverse Jacobian. dxda and dxdb are the s-derivatives of XE and YE; dyda and dydb are their
    ''' t-derivatives.
    ''' </summary>
    Private Sub JacobElem(ByVal ie As Integer, ByVal kg As Integer, ByRef dj As Double)
        Dim aj(3, 3) As Double
        Dim d11, d12, d21, d22, dd As Double
        Dim dxda, dxdb, dyda, dydb As Double
        Dim i As Integer

        XG(kg) = 0
        YG(kg) = 0
        TG(kg) = 0
        TGb(kg) = 0
        For i = 1 To 8
            XG(kg) = XG(kg) + XE(i) * Shape(i)
            YG(kg) = YG(kg) + YE(i) * Shape(i)
            TG(kg) = TG(kg) + TE(i) * Shape(i)
            TGb(kg) = TGb(kg) + TEb(i) * Shape(i)
        Next i

        dxda = 0
        dxdb = 0
        dyda = 0
        dydb = 0
        For i = 1 To 8
            dxda = dxda + Ds(i) * XE(i)
            dxdb = dxdb + Ds(i) * YE(i)
            dyda = dyda + Dt(i) * XE(i)
            dydb = dydb + Dt(i) * YE(i)
        Next i
        dj = dxda * dydb - dxdb * dyda
        ' A determinant <= 0 means a folded element or nodes not in counterclockwise order; the
        ' report is closed, so what it holds is kept, and End stops the program.
        If dj <= 0 Then
            Dim ms As String = "計算実行エラー"
            MsgBox("要素" & LTrim(Str(ie)) & "（ガウス点" & LTrim(Str(kg)) & _
            "）でヤコビアン面積が負か０になりました。", vbOKOnly, ms)
            SwK.Close()
            End
        End If

        ' These are the entries of the inverse Jacobian, divided by dj. Example: a 2 × 2 square
        ' with corners at (±1, ±1) gives dj = 1, so Dx = Ds and Dy = Dt.
        d11 = dydb / dj
        d12 = -dxdb / dj
        d21 = -dyda / dj
        d22 = dxda / dj

        For i = 1 To 8
            Dx(i) = d11 * Ds(i) + d12 * Dt(i)
            Dy(i) = d21 * Ds(i) + d22 * Dt(i)
        Next i

    End Sub

    ''' <summary>
    ''' Same as JacobElem, except that a nonpositive determinant does not stop the program: kh
    ''' becomes −1 and the routine returns without recomputing Dx and Dy. ElecField and ElemMatrixV
    ''' call it.
    ''' </summary>
    Private Sub JacobElemC(ByVal ie As Integer, ByVal kg As Integer, ByRef kh As Integer, ByRef dj As Double)
        Dim d11, d12, d21, d22, dd As Double
        Dim dxda, dxdb, dyda, dydb As Double
        Dim i As Integer

        kh = 0
        XG(kg) = 0
        YG(kg) = 0
        TG(kg) = 0
        TGb(kg) = 0
        For i = 1 To 8
            XG(kg) = XG(kg) + XE(i) * Shape(i)
            YG(kg) = YG(kg) + YE(i) * Shape(i)
            TG(kg) = TG(kg) + TE(i) * Shape(i)
            TGb(kg) = TGb(kg) + TEb(i) * Shape(i)
        Next i

        dxda = 0
        dxdb = 0
        dyda = 0
        dydb = 0
        For i = 1 To 8
            dxda = dxda + Ds(i) * XE(i)
            dxdb = dxdb + Ds(i) * YE(i)
            dyda = dyda + Dt(i) * XE(i)
            dydb = dydb + Dt(i) * YE(i)
        Next i
        dj = dxda * dydb - dxdb * dyda
        If dj <= 0 Then
            kh = -1
            Exit Sub
        End If

        d11 = dydb / dj
        d12 = -dxdb / dj
        d21 = -dyda / dj
        d22 = dxda / dj

        For i = 1 To 8
            Dx(i) = d11 * Ds(i) + d12 * Dt(i)
            Dy(i) = d21 * Ds(i) + d22 * Dt(i)
        Next i

    End Sub

    Private Sub LocalAxisValue2x(ByVal kk As Integer, ByVal k As Integer, ByRef s As Double, ByRef t As Double)
        Dim pa(3) As Single

        pa(1) = 0.99
        pa(2) = 0.95
        pa(3) = 0.9
        Select Case kk
            Case 1 '順方向加算
                s = -pa(k)
                t = -pa(k)
            Case 2
                s = 0
                t = -pa(k)
            Case 3
                s = pa(k)
                t = -pa(k)
            Case 4
                s = pa(k)
                t = 0
            Case 5
                s = pa(k)
                t = pa(k)
            Case 6
                s = 0
                t = pa(k)
            Case 7
                s = -pa(k)
                t = pa(k)
            Case 8
                s = -pa(k)
                t = 0
        End Select
    End Sub

    ''' <summary>
    ''' Writes the magnetic force on each material whose curve has more than one segment (NMdiv &gt;
    ''' 1). For each of its elements, OutSideCheck finds the material across each side, and only
    ''' sides facing the environment material KMenv are integrated by SideMagForce2, with rmyu0 =
    ''' Rmyu(KMenv, 0). Sides with no neighbouring element get material 0 and are skipped, because
    ''' KMenv is positive whenever this runs. Materials whose total force is zero are not printed.
    ''' </summary>
    Private Sub MagForce2()
        Dim Fmag, Fmax, Fx, Fy As Single
        Dim ltg(4) As Integer
        Dim ie, k, kmat, l, ig, icx As Integer
        Dim ic, ik As Integer
        Dim hx, hy, W As Double
        Dim cm As String
        Dim ud As Integer
        Dim rmyu0 As Single

        If Ntype = 2 Then
            cm = "＜材料番号、Ｆmx、Ｆmy、Ｆmall（絶対値）＞"
        Else
            cm = "＜材料番号、Ｆmr、Ｆmz、Ｆmall（絶対値）＞"
        End If
        SwK.WriteLine("＊＊ 磁性体が受ける磁気力 ＊＊")
        SwK.WriteLine(cm)
        rmyu0 = Rmyu(KMenv, 0)
        For kmat = 1 To Nmat
            If NMdiv(kmat) <= 1 Then GoTo 88
            hx = 0
            hy = 0
            Application.DoEvents()
            ic = 0

            For ie = 1 To Nelem
                If NumMat(ie) <> kmat Then GoTo 860
                Call OutSideCheck(ie, ltg) ' if outside of magnetic body
                For ik = 1 To 4
                    If ltg(ik) <> KMenv Then GoTo 855
                    Call SideMagForce2(ie, ik, rmyu0, hx, hy)
855:            Next ik

                If ic < 99 Then
                    ic = ic + 1
                Else
                    Application.DoEvents()
                    ic = 0
                End If
860:        Next ie

            W = Math.Sqrt(hx * hx + hy * hy)
            If W > 0 Then
                cm = Space(6) & Str(kmat)
                cm = cm & ",  " & Str(CSng(hx)) & ",  " & Str(CSng(hy))
                cm = cm & ",  " & Str(CSng(W))
                SwK.WriteLine(cm)
            End If
88:     Next kmat
    End Sub

    ''' <summary>
    ''' After the main sort by one coordinate, reorders each run of equal keys in work by the other
    ''' coordinate (y when kind is 1, x otherwise), so tied nodes get a fixed order. For a run at
    ''' positions is..xmax it sorts 1..kt by the secondary values with ShellSortStd, then permutes
    ''' nsort within the run. Example: work 1, 2, 2, 3 with secondary values 5 and 4 at positions 2
    ''' and 3 swaps those two entries. Setting i = xmax skips the rest of the run.
    ''' </summary>
    Private Sub MiniSort2(ByVal kind As Integer, ByRef nsort() As Integer, _
    ByVal work() As Single, ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim i, k, ic, [is], kt, kp, xmax As Integer
        Dim xm As Single
        Dim nk(10), nsg(), nxs(), nys() As Integer
        Dim xw(10), wxs(), wys() As Single

        For i = 1 To Npoint - 1
            If work(i) <> work(i + 1) Then GoTo 310
            xm = work(i)
            [is] = i
            For ic = (i + 1) To Npoint
                If xm <> work(ic) Then Exit For
                xmax = ic
            Next ic

            kt = xmax - [is] + 1
            ReDim nk(kt), xw(kt)

            k = 0
            For ic = [is] To xmax
                k = k + 1
                nk(k) = k
                kp = nsort(ic)
                If kind = 1 Then
                    xw(k) = ybuf(kp)
                Else
                    xw(k) = xbuf(kp)
                End If
            Next ic
            Call ShellSortStd(kt, nk, xw)

            For ic = 1 To kt
                k = [is] + nk(ic) - 1
                nk(ic) = nsort(k)
            Next ic
            For ic = 1 To kt
                k = [is] + ic - 1
                nsort(k) = nk(ic)
            Next ic
            i = xmax
310:    Next i
    End Sub

    ''' <summary>
    ''' For each side of element ie, identified by its midside node (local 2, 4, 6 or 8), finds
    ''' another element that has the same node among its midside nodes and returns that element's
    ''' material in mbuf. It returns 0 when no element matches. The search scans every element for
    ''' each side.
    ''' </summary>
    Private Sub OutSideCheck(ByVal ie As Integer, ByRef mbuf() As Integer)
        Dim ipb, i, ikm, ic As Integer
        Dim ike, iz As Integer
        For i = 1 To 4
            mbuf(i) = 0
            Select Case i
                Case 1
                    ipb = NNelem(ie, 2)
                Case 2
                    ipb = NNelem(ie, 4)
                Case 3
                    ipb = NNelem(ie, 6)
                Case Else
                    ipb = NNelem(ie, 8)
            End Select
            ikm = 0

            For ike = 1 To Nelem
                If ike <> ie Then
                    For iz = 1 To 4
                        Select Case iz
                            Case 1
                                ic = NNelem(ike, 2)
                            Case 2
                                ic = NNelem(ike, 4)
                            Case 3
                                ic = NNelem(ike, 6)
                            Case 4
                                ic = NNelem(ike, 8)
                        End Select
                        If ipb = ic Then
                            ikm = 1
                            mbuf(i) = NumMat(ike)
                            Exit For
                        End If
                    Next iz
                End If
                If ikm > 0 Then Exit For
            Next ike
        Next i
    End Sub

    ''' <summary>
    ''' Chooses a node renumbering. It sorts nodes by xbuf (ike 1) and by ybuf (ike 2), measures
    ''' each band width with BandWidth2, and keeps the narrower, preferring x on a tie. If that
    ''' width beats mbx, the width of the current Kcomp, it re-sorts with the winner and copies the
    ''' result into Kcomp; otherwise Kcomp is kept and mb = mbx. KRcomp is then built as the inverse
    ''' map, so KRcomp(Kcomp(i)) = i.
    ''' </summary>
    Private Sub PnumImproveNew(ByRef mb As Integer, ByVal mbx As Integer _
        , ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim kcomp1(), ike, ic, kp, mbf, mb5, iry As Integer
        Dim ie, ikc, icomp, i As Integer
        Dim rmax, XaxMax, YaxMax As Single

        ReDim kcomp1(Npoint)
        For ie = 1 To Nelem
            KdrawElem(ie) = 1
        Next ie
        rmax = 1.2
        ikc = 0
        Call AxisCheck(ikc, 1, Nelem, rmax, XaxisMin, XaxMax, YaxisMin, YaxMax)

        For ike = 1 To 2
            Call ShellSort2(ike, kcomp1, xbuf, ybuf)
            Call BandWidth2(mb, kcomp1)
            If ike = 1 Then
                mb5 = mb
                kp = 1
            ElseIf mb < mb5 Then
                mb5 = mb
                kp = ike
            End If
        Next ike
        If mb5 < mbx Then
            Call ShellSort2(kp, kcomp1, xbuf, ybuf)
            Call BandWidth2(mb, kcomp1)
            For icomp = 1 To Npoint
                Kcomp(icomp) = kcomp1(icomp)
            Next icomp
        Else
            mb = mbx
        End If
        For i = 1 To Npoint
            ike = Kcomp(i)
            KRcomp(ike) = i
        Next
    End Sub

    ''' <summary>
    ''' Adds each point charge QelecP to the right-hand side of the first dof of its node. In
    ''' axisymmetric runs the charge is multiplied by Dpai·X(ip), like the integrated sources.
    ''' </summary>
    Private Sub QelecSet()
        Dim za As Double
        Dim ic, id, ip As Integer
        For ic = 1 To NelecP
            ip = KelecP(ic)
            id = Ndim * (Kcomp(ip) - 1) + 1
            If Ntype = 2 Then
                Tf(Lcomp(id)) = Tf(Lcomp(id)) + QelecP(ic)
            Else
                za = Dpai * X(ip)
                Tf(Lcomp(id)) = Tf(Lcomp(id)) + za * QelecP(ic)
            End If
        Next ic
    End Sub

    ''' <summary>
    ''' Adds distributed sources to the right-hand side. The DataMat column used depends on
    ''' KindField: 2 for KindField 0, 1 for 2, and 3 for 3. Each element with a nonzero value adds
    ''' the integral of value × Ni to the first dof of its nodes, times Dpai·XG for Ntype 4. In the
    ''' eddy case the same pass sums value × plain area into RIe, which ResFile5 divides by. The
    ''' load handler does not call this for KindField 1.
    ''' </summary>
    Private Sub QintSet()
        Dim ak, et As Double
        Dim ie, [is], iz, kg, ic, i1, is1, mbfx, kmat As Integer
        Dim ip, i, j, id As Integer
        Dim dte, de, des, s, t As Double

        Select Case KindField
            Case 0 'electric field
                mbfx = 2
            Case 2 ' magnetic body (combined field)
                mbfx = 1
            Case Is = 3 ' eddy current field
                mbfx = 3
        End Select
        For ie = 1 To Nelem
            kmat = NumMat(ie)
            dte = DataMat(kmat, mbfx)
            If dte = 0 Then GoTo 820
            For i1 = 1 To 8
                ip = NNelem(ie, i1)
                XE(i1) = X(ip)
                YE(i1) = Y(ip)
            Next i1
            For [is] = 1 To 8
                Qq([is]) = 0
            Next [is]

            kg = 0
            For i = 1 To Ngaus
                s = PosGaus(i)
                For j = 1 To Ngaus
                    t = PosGaus(j)
                    kg = kg + 1
                    Call ShapeFunc(s, t)
                    Call JacobElem(ie, kg, ak)
                    et = ak * WeightG(i) * WeightG(j)
                    If KindField = 3 Then RIe(kmat) = RIe(kmat) + dte * et
                    If Ntype = 4 Then et = et * Dpai * XG(kg)
                    For [is] = 1 To 8
                        Qq([is]) = Qq([is]) + dte * Shape([is]) * et
                    Next [is]
                Next j
            Next i
            For i1 = 1 To 8
                ip = NNelem(ie, i1)
                ic = Ndim * (Kcomp(ip) - 1) + 1
                id = Lcomp(ic)
                Tf(id) = Tf(id) + Qq(i1)
            Next i1
820:    Next ie

        'if KindField = 2 since line charge is to create magnetization where Kmag() = 1
        If KindField = 2 Then
            ' mbfx is reused here as a flag for whether any material is flagged in Kmag.
            mbfx = 0
            For i = 1 To Nmat
                If Kmag(i) > 0 Then
                    mbfx = 1
                    Exit For
                End If
            Next i
            If mbfx > 0 Then
                For ie = 1 To Nelem
                    kmat = NumMat(ie)
                    dte = DataMat(kmat, 2)
                    des = DataMat(kmat, 3)
                    If dte = 0 And des = 0 Then GoTo 850
                    For i1 = 1 To 8
                        ip = NNelem(ie, i1)
                        XE(i1) = X(ip)
                        YE(i1) = Y(ip)
                    Next i1
                    For [is] = 1 To 8
                        Qq([is]) = 0
                    Next [is]
                    kg = 0
                    For i = 1 To Ngaus
                        s = PosGaus(i)
                        For j = 1 To Ngaus
                            t = PosGaus(j)
                            kg = kg + 1
                            Call ShapeFunc(s, t)
                            Call JacobElem(ie, kg, ak)
                            et = ak * WeightG(i) * WeightG(j)
                            If Ntype = 4 Then et = et * Dpai * XG(kg)

                            For [is] = 1 To 8
                                ' Each node receives the integral of −Dx·column 3 + Dy·column 2,
                                ' the negative z-component of ∇Ni × (column 2, column 3), from
                                ' elements where either column is nonzero.
                                de = (-Dx([is]) * des + Dy([is]) * dte)
                                Qq([is]) = Qq([is]) + de * et
                            Next [is]
                        Next j
                    Next i
                    For i1 = 1 To 8
                        ip = NNelem(ie, i1)
                        ic = Ndim * (Kcomp(ip) - 1) + 1
                        id = Lcomp(ic)
                        Tf(id) = Tf(id) + Qq(i1)
                    Next i1
850:            Next ie
            End If
        End If

    End Sub

    ''' <summary>
    ''' Damps one equation's new value tfb using the two previous values, tfx and tfxx. If the new
    ''' step |tfb − tfx| is larger than the previous step |tfx − tfxx|, it is shrunk to the previous
    ''' step's size, or to a fifth of itself when the previous step was 0. The result is then
    ''' blended as (tfb + 3·tfx + tfxx)/5. Example: tfb 10, tfx 6, tfxx 5 shrinks the step from 4 to
    ''' 1, giving 7, then (7 + 18 + 5)/5 = 6.
    ''' </summary>
    Private Sub RelaxCalc(ByRef tfb As Double, ByVal tfx As Double, ByVal tfxx As Double)
        Dim TF0, ta, tb As Double

        TF0 = tfb - tfx
        ta = Math.Abs(TF0)
        tb = Math.Abs(tfx - tfxx)
        If ta > tb Then
            If tb = 0 Then tb = 0.2 * ta
            tfb = tfx + TF0 * tb / ta
        End If
        tfb = (tfb + 3 * tfx + tfxx) / 5
    End Sub

    ''' <summary>
    ''' Draws the estimated remaining time in PictureBox1 as elapsed seconds b1 times rmesh/crate,
    ''' that is, elapsed time scaled by remaining work over work done. A negative elapsed value is
    ''' treated as a midnight wrap and increased by 86400 seconds. Example: 120 s elapsed with 0.4
    ''' done and 1.6 remaining gives 480 s.
    ''' </summary>
    Private Sub ReqTime(ByVal crate As Single, ByVal rmesh As Single, ByVal b1 As Single)
        Dim g As Graphics = PictureBox1.CreateGraphics
        Dim m As String
        Dim s As String = ""
        Dim rs As Single
        If b1 < 0 Then b1 = b1 + 86400
        rs = b1 * rmesh / crate
        Call TimConv(s, rs)
        m = "残り " & s
        g.Clear(Color.White)
        g.DrawString(m, New Font("ＭＳ ゴシック", 9), _
        Brushes.Black, 1, 1)
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the report and writes its header: title, input file name, kind of analysis and, for
    ''' the magnetostatic kinds, the iteration limit, tolerance and environment material when they
    ''' apply. It must run before anything else writes to SwK.
    ''' </summary>
    Private Sub ResFile1U()
        Dim m, s As String
        Dim cm As String = ""
        SwK = New System.IO.StreamWriter(Fy)
        SwK.WriteLine("＜＜２次元電磁界解析の計算結果＞＞")
        SwK.WriteLine(Title)
        m = "［入力データファイル］," & Fm
        SwK.WriteLine(m)
        Select Case KindField
            Case 0
                cm = "静電界"
            Case 1
                cm = "静磁界（電流なし）"
            Case 2
                cm = "静磁界（電流有り）"
            Case 3
                cm = "準定常電磁界（渦電流）"
        End Select
        s = "［解析種類］" & cm
        SwK.WriteLine(s)
        If KindField = 1 Or KindField = 2 Then
            If NKmax > 1 Then
                m = "最大繰返し計算回数," & Str(NKmax)
                SwK.WriteLine(m)
                m = "収束基準誤差率," & Str(EpsCalc)
                SwK.WriteLine(m)
            End If
            If KMenv > 0 Then
                m = "環境材料番号," & Str(KMenv)
                SwK.WriteLine(m)
            End If
        End If
        SwK.WriteLine("-----------------------------------------------")

    End Sub

    ''' <summary>
    ''' Writes the equation count, band width and number of stored entries. The eddy case passes
    ''' mbmax = 2·mba − 1, the full width, which is why its heading differs.
    ''' </summary>
    Private Sub ResFile2(ByVal mb As Integer)
        SwK.WriteLine("＊＊＊ 計算結果 ＊＊＊")
        Dim m As String
        If KindField < 3 Then
            m = "計算マトリックスの変数個数、ハーフバンド幅、保存インデックス数"
        Else
            m = "計算マトリックスの変数個数、フルバンド幅、保存インデックス数"
        End If
        SwK.WriteLine(m)
        m = "   " & Str(Neff) & ",   " & Str(mb) & ",   " & Str(NumEff)
        SwK.WriteLine(m)
    End Sub

    ''' <summary>
    ''' Writes one line per node in original numbering, reading values through Kcomp (and through
    ''' Lcomp for the potential), and tracks each column's maximum and its node in VarMax and
    ''' KVarMax. The eddy case prints the potential's magnitude and phase in degrees (57.295773
    ''' converts from radians), the magnitudes of the complex TUx and TUy, and their combined
    ''' magnitude. It must run before EddyCurrent, which replaces TUx and TUy.
    ''' </summary>
    Private Sub ResFile3(ByVal iter As Integer)
        Dim b1, b2 As Single
        Dim m As String
        Dim fx(4), rad, theta, rs, ry As Single
        Dim ip, k, k2 As Integer
        m = ""
        rad = 57.295773F
        If iter > 1 Then
            m = "繰返し計算回数," & Str(iter)
            SwK.WriteLine(m)
        End If
        SwK.WriteLine("＊＊ 節点の計算出力 ＊＊")
        If Ntype = 2 Then 'xy cordinate system
            Select Case KindField
                Case 0
                    m = "＜節点番号、電位、電束密度Ｄx、電束密度Ｄy、"
                    m = m & "全電束密度＞"
                Case 1
                    m = "＜節点番号、磁位、磁束密度Ｂx、磁束密度Ｂy、"
                    m = m & "全磁束密度＞"
                Case 2
                    m = "＜節点番号、Ａz、磁束密度Ｂx、磁束密度Ｂy、"
                    m = m & "全磁束密度＞"
                Case 3
                    m = "＜節点番号、Ａz絶対値、Ａz複素角(°)、Ｂx絶対値,"
                    m = m & "Ｂy絶対値、全磁束密度＞"
            End Select
        Else ' rz cordinate system
            Select Case KindField
                Case 0
                    m = "＜節点番号、電位、電束密度Ｄr、電束密度Ｄz、"
                    m = m & "全電束密度＞"
                Case 1
                    m = "＜節点番号、磁位、磁束密度Ｂr、磁束密度Ｂz、"
                    m = m & "全磁束密度＞"
                Case 2
                    m = "＜節点番号、Ａp、磁束密度Ｂr、磁束密度Ｂz、"
                    m = m & "全磁束密度＞"
                Case 3
                    m = "＜節点番号、Ａp絶対値、Ａp複素角(°)、Ｂr絶対値、"
                    m = m & "Ｂz絶対値、全磁束密度＞"
            End Select
        End If
        SwK.WriteLine(m)

        If KindField = 3 Then 'Eddy current field
            For ip = 1 To Npoint
                m = Str(ip)
                k = Kcomp(ip)
                k2 = 2 * k - 1
                b1 = Tf(Lcomp(k2))
                b2 = Tf(Lcomp(k2 + 1))
                fx(1) = Math.Sqrt(b1 * b1 + b2 * b2)
                m = m & ",  " & Str(fx(1))
                Call CompAngle(b1, b2, theta)
                rs = rad * theta
                m = m & ",  " & Str(rs)
                b1 = TUx(k)
                b2 = TUxb(k)
                rs = Math.Sqrt(b1 * b1 + b2 * b2)
                m = m & ",  " & Str(rs)
                fx(2) = rs
                b1 = TUy(k)
                b2 = TUyb(k)
                ry = Math.Sqrt(b1 * b1 + b2 * b2)
                m = m & ",  " & Str(ry)
                fx(3) = ry
                fx(4) = Math.Sqrt(rs * rs + ry * ry)
                m = m & ",  " & Str(fx(4))
                SwK.WriteLine(m)
                ' k is reused as the column counter here and is recomputed from Kcomp at the next
                ' node.
                For k = 1 To 4
                    If fx(k) > VarMax(k) Then
                        VarMax(k) = fx(k)
                        KVarMax(k) = ip
                    End If
                Next k
            Next ip
        Else
            For ip = 1 To Npoint
                m = Str(ip)
                k = Kcomp(ip)
                fx(1) = Tf(Lcomp(k))
                m = m & ",  " & Str(fx(1))
                fx(2) = TUx(k)
                m = m & ",  " & Str(fx(2))
                fx(3) = TUy(k)
                m = m & ",  " & Str(fx(3))
                fx(4) = TUA(k)
                m = m & ",  " & Str(fx(4))

                SwK.WriteLine(m)
                For k = 1 To 4
                    ' The static case compares absolute values but stores the signed value, so a
                    ' negative extreme is reported with its sign.
                    If Math.Abs(fx(k)) > Math.Abs(VarMax(k)) Then
                        VarMax(k) = fx(k)
                        KVarMax(k) = ip
                    End If
                Next k
            Next ip
        End If
    End Sub

    ''' <summary>
    ''' Writes the eddy-current density per node, as the magnitude and phase of TUx + j·TUy from
    ''' EddyCurrent, and tracks the largest magnitude in VarMax(5). Then, for materials with a
    ''' positive DataMat column 2, it writes their area, the magnitude and phase of RIe + j·RIeb,
    ''' and the loss from WEddy.
    ''' </summary>
    Private Sub ResFile4()
        Dim rad, theta As Single
        Dim cm, zb, zc As String
        Dim m, k, ie, nz, i As Integer
        Dim uv, us, ut, rs As Single
        rad = 57.295773F
        If Ntype = 2 Then
            cm = "渦Ｊz絶対値"
            zc = "渦Ｊz複素角(°)"
        Else
            cm = "渦Ｊp絶対値"
            zc = "渦Ｊp複素角(°)"
        End If

        SwK.WriteLine("＊＊ 渦電流密度 ＊＊")
        zc = "＜節点番号，" & cm & ", " & zc & "＞"
        SwK.WriteLine(zc)

        For i = 1 To Npoint
            zc = Str(i)
            m = Kcomp(i)
            uv = TUx(m)
            ut = TUy(m)
            rs = Math.Sqrt(uv * uv + ut * ut)
            zc = zc & ",  " & Str(rs)
            If rs > VarMax(5) Then
                VarMax(5) = rs
                KVarMax(5) = i
            End If
            Call CompAngle(uv, ut, theta)
            rs = rad * theta
            zc = zc & ",  " & Str(rs)
            SwK.WriteLine(zc)
        Next i
        nz = 0
        For i = 1 To Nmat
            If DataMat(i, 2) > 0 Then
                nz = 1
                Exit For
            End If
        Next i
        If nz > 0 Then
            If Ntype = 2 Then
                cm = "渦Ｉz絶対値"
                zc = "渦Ｉz複素角(°)"
                zb = "渦電力（単位厚さ当り）＞"
            Else
                cm = "渦Ｉp絶対値"
                zc = "渦Ｉp複素角(°)"
                zb = "渦電力＞"
            End If
            SwK.WriteLine("＊＊ 材料別の渦電流 ＊＊")
            zc = "＜材料番号，断面積, " & cm & ", " & zc & ", " & zb
            SwK.WriteLine(zc)
            For i = 1 To Nmat
                If DataMat(i, 2) > 0 Then
                    zc = Str(i)
                    rs = Area(i)
                    zc = zc & ",  " & Str(rs)
                    uv = RIe(i)
                    ut = RIeb(i)
                    rs = Math.Sqrt(uv * uv + ut * ut)
                    zc = zc & ",  " & Str(rs)
                    Call CompAngle(uv, ut, theta)
                    rs = rad * theta
                    zc = zc & ",  " & Str(rs)
                    rs = WEddy(i)
                    zc = zc & ",  " & Str(rs)
                    SwK.WriteLine(zc)
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Writes impedance data for materials with DataMat column 2 equal to 0 and column 3 nonzero:
    ''' area, RIe from QintSet, the magnitude of RImp + j·RImpb, that value divided by RIe, and its
    ''' phase in degrees. km starts at 0, so nothing is written when no material qualifies.
    ''' </summary>
    Private Sub ResFile5()
        Dim fz As Single
        Dim us, ut, rs, rad, theta As Single
        Dim km, i As Integer
        Dim cm As String
        rad = 57.295773F
        For i = 1 To Nmat
            If DataMat(i, 2) = 0 And DataMat(i, 3) <> 0 Then
                km = 1
                Exit For
            End If
        Next i
        If km > 0 Then
            SwK.WriteLine("＊＊ インピーダンス ＊＊")
            If Ntype = 2 Then
                SwK.WriteLine("単位厚さ当りの値を示す")
            End If
            cm = "＜材料番号，断面積, 負荷電流, 誘起電圧"
            cm = cm & ", インピーダンス, 複素角＞"
            SwK.WriteLine(cm)
            For i = 1 To Nmat
                If DataMat(i, 2) = 0 And DataMat(i, 3) <> 0 Then
                    cm = Str(i)
                    rs = Area(i)
                    cm = cm & ",  " & Str(rs)
                    rs = RIe(i)
                    cm = cm & ",  " & Str(rs)
                    us = RImp(i)
                    ut = RImpb(i)
                    rs = Math.Sqrt(us * us + ut * ut)
                    cm = cm & ",  " & Str(rs)
                    us = RImp(i) / RIe(i)
                    ut = RImpb(i) / RIe(i)
                    rs = Math.Sqrt(us * us + ut * ut)
                    cm = cm & ",  " & Str(rs)
                    Call CompAngle(us, ut, theta)
                    rs = rad * theta
                    cm = cm & ",  " & Str(rs)
                    SwK.WriteLine(cm)
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Writes the table of column maxima from VarMax and KVarMax, and copies the same lines into
    ''' CalcRes, which the load handler shows in its final message. Labels depend on KindField and
    ''' on whether Ntype is below 3, and the eddy case adds a fifth row. Space pads each line so the
    ''' value starts at column 14 and the node number at column 34.
    ''' </summary>
    Private Sub ResFile6()
        Dim cc, cl As String
        Dim cx(5) As String
        Dim ik, kmp As Integer
        cc = "-------------------------------------------------------"
        SwK.WriteLine(cc)
        SwK.WriteLine("＜最大値データ＞")
        cl = "注）絶対値の最大。"
        SwK.WriteLine(cl)
        CalcRes = "＜最大値データ＞" & vbCrLf & cl
        cl = "変数項目、      最大値、            節点番号"
        SwK.WriteLine(cl)
        CalcRes = CalcRes & vbCrLf & cl

        Select Case KindField
            Case 0
                cx(1) = "電位"
                If Ntype < 3 Then
                    cx(2) = "電束密度Ｄx"
                    cx(3) = "電束密度Ｄy"
                Else
                    cx(2) = "電束密度Ｄr"
                    cx(3) = "電束密度Ｄz"
                End If
                cx(4) = "全電束密度"
            Case 1
                cx(1) = "磁位"
                If Ntype < 3 Then
                    cx(2) = "磁束密度Ｂx"
                    cx(3) = "磁束密度Ｂy"
                Else
                    cx(2) = "磁束密度Ｂr"
                    cx(3) = "磁束密度Ｂz"
                End If
                cx(4) = "全磁束密度"
            Case 2
                If Ntype < 3 Then
                    cx(1) = "Ａz"
                    cx(2) = "磁束密度Ｂx"
                    cx(3) = "磁束密度Ｂy"
                Else
                    cx(1) = "Ａp"
                    cx(2) = "磁束密度Ｂr"
                    cx(3) = "磁束密度Ｂz"
                End If
                cx(4) = "全磁束密度"
            Case 3
                If Ntype < 3 Then
                    cx(1) = "Ａz絶対値"
                    cx(2) = "Ｂx絶対値"
                    cx(3) = "Ｂy絶対値"
                    cx(5) = "渦Ｊz絶対値"
                Else
                    cx(1) = "Ａp絶対値"
                    cx(2) = "Ｂr絶対値"
                    cx(3) = "Ｂz絶対値"
                    cx(5) = "渦Ｊp絶対値"
                End If
                cx(4) = "全磁束密度"
        End Select
        If KindField < 3 Then
            kmp = 4
        Else
            kmp = 5
        End If
        For ik = 1 To kmp
            cl = cx(ik) & ",  "
            cl = cl & Space(14 - Len(cl)) & Str(VarMax(ik)) & ",  "
            cl = cl & Space(34 - Len(cl)) & Str(KVarMax(ik))
            SwK.WriteLine(cl)
            CalcRes = CalcRes & vbCrLf & cl
        Next ik

    End Sub
    ''' <summary>
    ''' Imposes equation k = ub in the symmetric profile store while keeping the matrix symmetric.
    ''' Every stored entry in column k above the diagonal, and in row k of the later columns within
    ''' mb, is moved to the right-hand side as −entry·ub and then zeroed. The diagonal becomes 1 and
    ''' Tf(k) becomes ub. It must run after assembly and after all sources are added, because it
    ''' overwrites Tf(k).
    ''' </summary>
    Private Sub RestCond(ByVal k As Integer, ByVal mb As Integer, ByVal ub As Double)
        Dim ld, j, i, kx, lz As Integer
        Dim lc, lx As Integer

        If k > 1 Then
            ld = k - mb + 1
            If ld < 1 Then ld = 1
            For j = ld To k - 1
                i = k - j
                kx = Idiag(k) - i
                ' kx addresses entry (j, k). If it is not above Idiag(k − 1), row j lies outside
                ' column k's profile and there is nothing to clear.
                If kx <= Idiag(k - 1) Then GoTo 310

                If ub <> 0 Then Tf(j) = Tf(j) - Tk(kx) * ub
                Tk(kx) = 0
310:        Next j
        End If

        If k >= Neff Then GoTo 330
        lc = mb
        lx = k + mb - 1
        If lx > Neff Then lc = Neff - k + 1
        For j = 2 To lc
            lz = k + j - 1
            kx = Idiag(lz) - j + 1
            ' kx addresses entry (k, lz) in column lz, and the same profile test is made against
            ' Idiag(lz − 1).
            If kx <= Idiag(k + j - 2) Then GoTo 320

            If ub <> 0 Then Tf(lz) = Tf(lz) - Tk(kx) * ub
            Tk(kx) = 0
320:    Next j
330:    Tk(Idiag(k)) = 1
        Tf(k) = ub

    End Sub

    ''' <summary>
    ''' Nonsymmetric counterpart of RestCond for the eddy layout. It zeroes row k's stored entries
    ''' left of the diagonal and, within mh, right of it. It moves column k's entries above and
    ''' below the diagonal to their rows' right-hand sides as −entry·ub, then sets the diagonal to 1
    ''' and Tf(k) to ub. Addressing follows InitialSet2A: Idiag(i) − d is (i, i − d) and Idiag(i) +
    ''' d is (i − d, i).
    ''' </summary>
    Private Sub RestCondA(ByVal k As Integer, ByVal mh As Integer, ByVal ub As Double)
        Dim lp, kx As Integer
        Dim i, j, kz As Integer
        Dim lc, lz As Integer

        lp = k - NumDiag(k) + 1
        For i = lp To k
            kx = Idiag(k) + i - k
            If i = k Then
                Tk(kx) = 1
            Else
                kz = Idiag(k) + k - i
                If ub <> 0 Then Tf(i) = Tf(i) - Tk(kz) * ub
                Tk(kz) = 0
                Tk(kx) = 0
            End If
        Next i

        If k >= Neff Then GoTo 280 '...... Upper triangular part

        lc = k + mh - 1
        If lc > Neff Then lc = Neff
        For i = k + 1 To lc
            kx = i - k
            ' Only columns whose profile reaches back to row k hold an entry for it.
            If kx >= NumDiag(i) Then GoTo 270

            lz = Idiag(i) + kx
            kz = Idiag(i) - kx
            If ub <> 0 Then Tf(i) = Tf(i) - Tk(kz) * ub
            Tk(kz) = 0
            Tk(lz) = 0
270:    Next i

280:    Tf(k) = ub

    End Sub

    ''' <summary>
    ''' Unmarks, in the automatic zero-restraint marks, the nodes whose |X| is below a millionth of
    ''' the largest |X| from RMaxCalc. Example: when the largest is 0.5, the limit is 5e-7.
    ''' </summary>
    Private Sub RestRTreat(ByRef nbuf() As Integer)
        Dim ip, i As Integer
        Dim rw, rmax As Single

        Call RMaxCalc(rmax)
        rw = 0.000001 * rmax
        For i = 1 To Npoint
            If Math.Abs(X(i)) < rw Then
                nbuf(i) = 0
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Finds the largest |X| over the nodes used by elements, scanning element by element.
    ''' </summary>
    Private Sub RMaxCalc(ByRef rmax As Single)
        Dim ip, ie, i1 As Integer
        Dim xb As Single

        rmax = 0
        For ie = 1 To Nelem
            For i1 = 1 To 8
                ip = NNelem(ie, i1)
                xb = Math.Abs(X(ip))
                If xb > rmax Then rmax = xb
            Next i1
        Next ie
    End Sub

    ''' <summary>
    ''' Evaluates the eight quadratic serendipity shape functions and their s and t derivatives at
    ''' the local point (s, t), storing them in the shared Shape, Ds and Dt arrays. Odd local
    ''' numbers are the corners, counterclockwise from (−1, −1) through (1, −1) and (1, 1) to (−1,
    ''' 1); even numbers are the midsides between them, starting at (0, −1). Check: at (−1, −1),
    ''' Shape(1) = (−1 + 1 + 1 + 1 + 1 + 1)/4 = 1.
    ''' </summary>
    Private Sub ShapeFunc(ByVal s As Double, ByVal t As Double)
        Dim s2, ss2, st, st2, t2, sst, sst2, stt2 As Double

        '...... Shape function

        s2 = s * 2
        ' The helper names do not follow one pattern: stt2 is 2t, sst2 is 2st, st2 is s²t and sst
        ' is st².
        stt2 = t * 2
        ss2 = s * s
        t2 = t * t
        st = s * t
        st2 = ss2 * t
        sst = s * t2
        sst2 = st * 2
        Shape(1) = (-1 + st + ss2 + t2 - st2 - sst) / 4
        Shape(2) = (1 - t - ss2 + st2) / 2
        Shape(3) = (-1 - st + ss2 + t2 - st2 + sst) / 4
        Shape(4) = (1 + s - t2 - sst) / 2
        Shape(5) = (-1 + st + ss2 + t2 + st2 + sst) / 4
        Shape(6) = (1 + t - ss2 - st2) / 2
        Shape(7) = (-1 - st + ss2 + t2 + st2 - sst) / 4
        Shape(8) = (1 - s - t2 + sst) / 2

        '...... Gradient of the shape functions

        Ds(1) = (t + s2 - sst2 - t2) / 4
        Ds(2) = -s + st
        Ds(3) = (-t + s2 - sst2 + t2) / 4
        Ds(4) = (1 - t2) / 2
        Ds(5) = (t + s2 + sst2 + t2) / 4
        Ds(6) = -s - st
        Ds(7) = (-t + s2 + sst2 - t2) / 4
        Ds(8) = (-1 + t2) / 2

        Dt(1) = (s + stt2 - ss2 - sst2) / 4
        Dt(2) = (-1 + ss2) / 2
        Dt(3) = (-s + stt2 - ss2 + sst2) / 4
        Dt(4) = -t - st
        Dt(5) = (s + stt2 + ss2 + sst2) / 4
        Dt(6) = (1 - ss2) / 2
        Dt(7) = (-s + stt2 + ss2 - sst2) / 4
        Dt(8) = -t + st

    End Sub

    ''' <summary>
    ''' Orders the nodes by xbuf (kind 1) or ybuf (kind 2), breaking ties with the other coordinate
    ''' through MiniSort2. Each node's rank is written into kcbuf, so kcbuf(original node) = new
    ''' position.
    ''' </summary>
    Private Sub ShellSort2(ByVal kind As Integer, ByRef kcbuf() As Integer, _
        ByVal xbuf() As Single, ByVal ybuf() As Single)

        Dim i As Integer
        Dim ipx() As Integer
        Dim work() As Single

        ReDim ipx(Npoint), work(Npoint)

        Select Case kind
            Case 1
                For i = 1 To Npoint
                    ipx(i) = i
                    work(i) = xbuf(i)
                Next i
            Case 2
                For i = 1 To Npoint
                    ipx(i) = i
                    work(i) = ybuf(i)
                Next i
        End Select

        Call ShellSortStd(Npoint, ipx, work)
        Call MiniSort2(kind, ipx, work, xbuf, ybuf)
        For i = 1 To Npoint
            kcbuf(ipx(i)) = i
        Next i

    End Sub

    ''' <summary>
    ''' Sorts work(1..nx) in ascending order with a Shell sort whose gap halves on each pass, moving
    ''' nsort along so it records where each key came from. Equal keys may change order, which
    ''' MiniSort2 settles afterwards. Example: nx = 10 uses gaps 5, 2 and 1.
    ''' </summary>
    Private Sub ShellSortStd(ByVal nx As Integer, ByRef nsort() As Integer, _
    ByRef work() As Single)
        Dim n, s, t, i As Integer
        Dim u As Single

        n = nx
        Do While n > 1
            n = n \ 2
            For s = (n + 1) To nx
                u = work(s)
                t = nsort(s)
                For i = s - n To 1 Step -n
                    If work(i) < u Then Exit For
                    work(i + n) = work(i)
                    nsort(i + n) = nsort(i)
                Next i
                ' When the inner loop ends without Exit, i has stepped below 1, so i + n is the
                ' lowest slot in this gap chain. After Exit, it is the slot just above the first
                ' smaller key.
                work(i + n) = u
                nsort(i + n) = t
            Next s
        Loop

    End Sub

    ''' <summary>
    ''' For Gauss point ig on a three-node side, overwrites Shape(1..3) and Ds(1..3) with the
    ''' quadratic one-dimensional functions for nodes at s = −1, 0 and 1. It returns dj as the
    ''' length of d(XE, YE)/ds times WeightG(ig), and also times Dpai·(interpolated XE) for Ntype 4.
    ''' Element data in Shape and Ds must be recomputed after this call.
    ''' </summary>
    Private Sub SideJacob(ByVal ig As Integer, ByRef dj As Double)
        Dim rw As Double
        Dim s, s2 As Double
        Dim x1, x2, y1, y2 As Double
        Dim i As Integer

        s = PosGaus(ig)
        s2 = s * 2
        rw = s * s

        Shape(1) = (-s + rw) / 2
        Shape(2) = 1 - rw
        Shape(3) = (s + rw) / 2
        Ds(1) = (-1 + s2) / 2
        Ds(2) = -s2
        Ds(3) = (1 + s2) / 2

        rw = 0
        x1 = 0
        x2 = 0
        For i = 1 To 3
            rw = rw + XE(i) * Shape(i)
            x1 = x1 + Ds(i) * XE(i)
            x2 = x2 + Ds(i) * YE(i)
        Next i
        dj = Math.Sqrt(x1 ^ 2 + x2 ^ 2) * WeightG(ig)
        If Ntype = 4 Then dj = dj * Dpai * rw
    End Sub

    ''' <summary>
    ''' Integrates the force on side k of element ie as the stress tensor (B·Bᵀ − ½|B|²·I)/rmyu0
    ''' applied to the side normal, with B interpolated from the nodal TUx and TUy. Side k uses
    ''' local nodes 2k − 1, 2k and 2k + 1, the last wrapping to 1 for side 4. At each point the
    ''' normal comes from a chord (nodes 1–2, 1–3 or 2–3) rotated as (dy, −dx), which points out of
    ''' the element for counterclockwise node order. The cases cover only three Gauss points.
    ''' </summary>
    Private Sub SideMagForce2(ByVal ie As Integer, ByVal k As Integer, _
        ByVal rmyu0 As Single, ByRef fx As Double, ByRef fy As Double)
        Dim aj As Double
        Dim bb, fb, rbx, rby As Single
        Dim ik, l, ip, it As Integer
        Dim ig, i, j As Integer
        Dim ltg(3) As Integer
        Dim fe(2) As Double
        Dim ae(3) As Double, be(3) As Double ' side,vector
        Dim mex(2, 2) As Double, temp(2) As Double, ue(2) As Double
        Dim vt(2) As Double

        l = 2 * (k - 1) 'edge number
        For ik = 1 To 3
            ltg(ik) = l + ik
        Next ik
        If k = 4 Then ltg(3) = 1
        For ik = 1 To 3
            ip = NNelem(ie, ltg(ik))
            XE(ik) = X(ip)
            YE(ik) = Y(ip)
            l = Kcomp(ip)
            ae(ik) = TUx(l)
            be(ik) = TUy(l)
        Next ik
        For ig = 1 To Ngaus
            Call SideJacob(ig, aj)
            rbx = 0
            rby = 0
            For i = 1 To 3
                rbx = rbx + Shape(i) * ae(i)
                rby = rby + Shape(i) * be(i)
            Next i
            fb = 0.5 * (rbx * rbx + rby * rby)
            mex(1, 1) = (rbx * rbx - fb) / rmyu0
            mex(1, 2) = rbx * rby / rmyu0
            mex(2, 1) = mex(1, 2)
            mex(2, 2) = (rby * rby - fb) / rmyu0
            Select Case ig
                Case 1
                    rbx = XE(2) - XE(1)
                    rby = YE(2) - YE(1)
                Case 2
                    rbx = XE(3) - XE(1)
                    rby = YE(3) - YE(1)
                Case 3
                    rbx = XE(3) - XE(2)
                    rby = YE(3) - YE(2)
            End Select
            bb = Math.Sqrt(rbx * rbx + rby * rby)
            ue(1) = rby / bb
            ue(2) = -rbx / bb
            For i = 1 To 2
                vt(i) = 0
                For j = 1 To 2
                    vt(i) = vt(i) + mex(i, j) * ue(j)
                Next j
            Next i
            fx = fx + vt(1) * aj
            fy = fy + vt(2) * aj
        Next ig

    End Sub

    ''' <summary>
    ''' Factors the symmetric profile matrix in place as Uᵀ·D·U, column by column. For each row kk
    ''' in column kc's profile, it subtracts the sum of U(l, kc)·D(l)·U(l, kk) over the shared
    ''' profile, then divides by D(kk) above the diagonal; on the diagonal the result is the new
    ''' D(kc). Row r of column kc is at Idiag(kc) − kc + r. Every nx/10 columns it redraws the
    ''' status text and, for single-pass runs, moves the progress bar and the time estimate.
    ''' </summary>
    Private Sub Solver1(ByVal nx As Integer)

        Dim llq As Integer
        Dim lr, kc, kd, kk, nd, kq, lf, lxb As Integer
        Dim ldd, ll, lud, ks, nl, ni, it As Integer
        Dim d4 As Double
        Dim fw, fy, fz, fx, pw As Single
        Dim a, tm As String
        Dim g As Graphics = PictureBox2.CreateGraphics
        Dim font As Font = New Font("ＭＳ ゴシック", 9)
        Dim brush As Brush = New SolidBrush(Color.Black)
        tm = ""
        fw = 0.8
        fy = nx / 10 - 0.001
        pw = fy
        lr = 0
        Dim ftime2 As Date = Now()
        Dim etime As Single = TimeLap(Timst, ftime2) ' calculation elapse time
        Dim etime2 As Single
        Application.DoEvents()

        llq = 0
        tm = ""
        a = "ｿﾙﾊﾞｰ1 計算中   "
        Call TimCal(1, tm)
        a = a & tm
        g.Clear(Color.White)

        g.DrawString(a, font, brush, 1, 1)

        For kc = 2 To nx
            nd = Idiag(kc) - kc
            lud = (Idiag(kc - 1) - nd) + 1

            For kk = lud To kc
                d4 = 0
                ll = Idiag(kk) - kk
                nl = 1
                If kk > 1 Then nl = (Idiag(kk - 1) - ll) + 1
                ks = lud
                If nl > lud Then ks = nl
                ldd = nd + kk
                ni = kk - 1

                For lxb = ks To ni
                    If ks <= ni Then
                        kd = nd + lxb
                        it = Idiag(lxb)
                        kq = ll + lxb
                        d4 = d4 + Tk(kd) * Tk(it) * Tk(kq)
                    End If
                Next lxb

                If kk = kc Then
                    lf = nd + kc
                    Tk(lf) = Tk(lf) - d4
                Else
                    it = Idiag(kk)
                    Tk(ldd) = (Tk(ldd) - d4) / Tk(it)
                End If
            Next kk
            pw = pw - 1

            ' fw starts at 0.8 and falls by 0.06 per tenth of the columns. With Fw1 = 0 and Fw2 =
            ' 100 the bar shows 100·(1 − fw): 26 % after the first tenth and 32 % after the
            ' second. The time estimate starts at the second tenth and uses elapsed solver time ×
            ' fw/(fz − 0.23).
            If pw <= 0 Then
                a = "ｿﾙﾊﾞｰ1  k=" & Str(lxb) & "  "
                Call TimCal(1, tm)
                a = a & tm
                g.Clear(Color.White)
                g.DrawString(a, font, brush, 1, 1)
                If NKmax = 1 Then
                    fw = fw - 0.06
                    fz = 1 - fw
                    fx = fw * Fw1 + fz * Fw2
                    ProgressBar1.Value = 100 * fx / Fw2
                    If lr > 0 And lr < 9 Then
                        Dim ftime3 As Date = Now()
                        etime2 = TimeLap(Timst, ftime3)
                        etime2 = etime2 - etime
                        Call ReqTime(fz - 0.23, fw, etime2)
                    End If

                End If
                lr = lr + 1
                pw = fy
            End If
            If llq < 999 Then
                llq = llq + 1
            Else
                Application.DoEvents()
                llq = 0
            End If
        Next kc
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Crout factorization of the nonsymmetric eddy matrix in place. For each step nd it completes
    ''' column nd of L, with the pivot on the diagonal, by subtracting L(jc, ks)·U(ks, nd). It then
    ''' checks the pivot and forms row nd of U, which has a unit diagonal, by subtracting and
    ''' dividing by the pivot. Row 1 of U is scaled first by Tk(1). NumDiag tests skip entries
    ''' outside a profile. A pivot below 1e-32 in magnitude ends the program after closing the
    ''' report.
    ''' </summary>
    Private Sub Solver1A(ByVal mh As Integer, ByVal nx As Integer)

        Dim llq As Integer
        Dim kc, kd, nd, kk, ku, lc, ks, nl, imx, kch1 As Integer
        Dim im1, ic, id, iy, ite1, ite2, jc, id1, id2, llk As Integer
        Dim d1, d4, dg As Double
        Dim ab, af, pw, fy, fx As Single
        Dim ftime1, ftime2 As Date
        Dim etime, etime2 As Single
        Dim a, tm As String

        Dim g As Graphics = PictureBox2.CreateGraphics
        Dim font As Font = New Font("ＭＳ ゴシック", 9)
        Dim brush As Brush = New SolidBrush(Color.Black)
        tm = ""
        af = 0.8
        fy = nx / 10 - 0.001
        pw = fy
        kch1 = 0
        ftime1 = Now() ' for timer
        etime = TimeLap(Timst, ftime1) ' calculation elapse time
        Application.DoEvents()
        llq = 0
        tm = ""
        a = "ｿﾙﾊﾞｰ1A 計算中   "
        Call TimCal(1, tm)
        a = a & tm
        g.Clear(Color.White)
        g.DrawString(a, font, brush, 1, 1)
        d4 = 1.0E-32

        '...... Upper triangular system

        For kc = 2 To mh
            lc = kc - 1
            If lc >= NumDiag(kc) Then GoTo 330

            id = Idiag(kc) + lc
            Tk(id) = Tk(id) / Tk(1)
330:    Next kc
        For kc = 2 To nx
            nd = kc
            lc = kc + mh - 1
            If lc > nx Then lc = nx
            For jc = nd To lc
                im1 = jc - nd
                If im1 >= NumDiag(jc) Then GoTo 335

                ic = Idiag(jc) - im1
                ku = jc - mh + 1
                If ku < 1 Then ku = 1
                d1 = 0
                For ks = ku To nd - 1
                    iy = jc - ks
                    If iy >= NumDiag(jc) Then GoTo 340

                    ite1 = Idiag(jc) - iy
                    ite2 = nd - ks
                    If ite2 >= NumDiag(nd) Then GoTo 340

                    ite2 = Idiag(nd) + ite2
                    d1 = d1 + Tk(ite1) * Tk(ite2)
340:            Next ks
                Tk(ic) = Tk(ic) - d1
335:        Next jc

            jc = nd
            dg = Tk(Idiag(jc))
            If Math.Abs(dg) < d4 Then
                a = "ｿﾙﾊﾞｰ1Aでﾋﾟﾎﾞｯﾄが0になりました！"
                MsgBox(a, , "計算エラー")
                SwK.Close()
                End
            End If
            lc = jc + mh - 1
            If lc > nx Then lc = nx
            For nd = jc + 1 To lc
                im1 = nd - jc
                If im1 >= NumDiag(nd) Then GoTo 400

                ic = Idiag(nd) + im1
                ku = nd - mh + 1
                If ku < 1 Then ku = 1
                d1 = 0
                For ks = ku To jc - 1
                    iy = jc - ks
                    If iy >= NumDiag(jc) Then GoTo 360

                    ite1 = Idiag(jc) - iy
                    ite2 = nd - ks
                    If ite2 >= NumDiag(nd) Then GoTo 360

                    ite2 = Idiag(nd) + ite2
                    d1 = d1 + Tk(ite1) * Tk(ite2)
360:            Next ks
                Tk(ic) = (Tk(ic) - d1) / dg
400:        Next nd
            pw = pw - 1

            If pw <= 0 Then
                a = "ｿﾙﾊﾞｰ1A  k=" & Str(ks) & "  "
                Call TimCal(1, tm)
                a = a & tm
                g.Clear(Color.White)
                g.DrawString(a, font, brush, 1, 1)

                If NKmax = 1 Then
                    af = af - 0.06
                    ab = 1 - af
                    fx = af * Fw1 + ab * Fw2
                    ProgressBar1.Value = 100 * fx / Fw2
                    If kch1 > 0 And kch1 < 9 Then
                        ftime2 = Now()
                        etime2 = TimeLap(Timst, ftime2)
                        etime2 = etime2 - etime
                        Call ReqTime(ab - 0.23, af, etime2)
                    End If
                End If
                kch1 = kch1 + 1
                pw = fy
            End If

            If llq < 999 Then
                llq = llq + 1
            Else
                Application.DoEvents()
                llq = 0
            End If

        Next kc
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Solves with the Uᵀ·D·U factors from Solver1, overwriting Tf. It does forward substitution
    ''' with the unit lower factor, using each column's profile; then divides by the diagonal D,
    ''' stopping the program if a value is ≤ 0; then does back substitution over the band mh.
    ''' </summary>
    Private Sub Solver2(ByVal mh As Integer, ByVal nx As Integer)
        Dim lr, kc, kd, nd, ie, jc, minj, ik As Integer
        Dim sx As Double
        Dim a, tm As String
        Dim g As Graphics = PictureBox2.CreateGraphics
        Dim font As Font = New Font("ＭＳ ゴシック", 9)
        Dim brush As Brush = New SolidBrush(Color.Black)
        tm = ""
        a = "ｿﾙﾊﾞｰ2 計算中   "
        Call TimCal(1, tm)
        a = a & tm
        g.Clear(Color.White)
        g.DrawString(a, font, brush, 1, 1)
        Application.DoEvents()

        For kc = 2 To nx
            sx = 0
            nd = Idiag(kc) - kc

            minj = Idiag(kc - 1) - nd + 1
            jc = kc - 1

            If minj <> kc Then
                For ik = minj To jc
                    kd = nd + ik
                    sx = sx + Tk(kd) * Tf(ik)
                Next

            End If

            Tf(kc) = Tf(kc) - sx
        Next kc

        For kc = 1 To nx
            nd = Idiag(kc)
            If Tk(nd) <= 0 Then
                a = "ｿﾙﾊﾞｰ2でﾋﾟﾎﾞｯﾄが0以下になりました！"
                MsgBox(a, , "計算エラー")
                SwK.Close()
                End
            End If

            Tf(kc) = Tf(kc) / Tk(nd)
        Next kc

        For kc = (nx - 1) To 1 Step -1
            ie = kc + 1
            ik = ie + mh - 1
            If ik > nx Then ik = nx
            sx = 0

            For jc = ie To ik
                ' Idiag(jc − 1) − Idiag(jc) + jc + 1 is the first stored row of column jc, so
                ' columns starting below row kc hold nothing for it.
                If Idiag(jc - 1) - Idiag(jc) + jc + 1 > kc Then GoTo 400
                kd = Idiag(jc) - jc + kc
                sx = sx + Tk(kd) * Tf(jc)
400:        Next jc

            Tf(kc) = Tf(kc) - sx
        Next kc
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Solves with the Crout factors from Solver1A. Forward substitution divides by each pivot
    ''' L(kc, kc), and back substitution uses the unit upper factor; both are limited to the band mh
    ''' and to stored entries.
    ''' </summary>
    Private Sub Solver2A(ByVal mh As Integer, ByVal nx As Integer)
        Dim lr, kc, kd, id, jc, minj, ie As Integer
        Dim sx, d1, d4 As Double
        Dim a, tm As String
        Dim g As Graphics = PictureBox2.CreateGraphics
        Dim font As Font = New Font("ＭＳ ゴシック", 9)
        Dim brush As Brush = New SolidBrush(Color.Black)
        tm = ""
        a = "ｿﾙﾊﾞｰ2A 計算中   "

        Call TimCal(1, tm)
        a = a & tm
        g.Clear(Color.White)
        g.DrawString(a, font, brush, 1, 1)
        Application.DoEvents()
        d4 = 1.0E-32
        Tf(1) = Tf(1) / Tk(1)
        For kc = 2 To nx
            minj = kc - mh + 1
            If minj < 1 Then minj = 1

            For jc = minj To kc - 1
                kd = kc - jc
                If kd < NumDiag(kc) Then
                    id = Idiag(kc) - kd
                    Tf(kc) = Tf(kc) - Tk(id) * Tf(jc)
                End If

            Next jc
            d1 = Tk(Idiag(kc))

            If Math.Abs(d1) < d4 Then
                a = "ｿﾙﾊﾞｰ2Aでﾋﾟﾎﾞｯﾄが0になりました！"
                MsgBox(a, , "計算エラー")
                SwK.Close()
                End
            End If

            Tf(kc) = Tf(kc) / d1
        Next kc

        For kc = (nx - 1) To 1 Step -1
            jc = kc + mh - 1
            If jc > nx Then jc = nx

            For ie = kc + 1 To jc
                kd = ie - kc
                If kd >= NumDiag(ie) Then GoTo 400

                id = Idiag(ie) + kd
                Tf(kc) = Tf(kc) - Tk(id) * Tf(ie)
400:        Next ie
        Next kc
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Returns in coeff the material value at level tempb. When NMdiv is 0 it is Rmyu(kmat, 0).
    ''' Otherwise it interpolates Rmyu linearly over the BMat breakpoints, in the first segment
    ''' whose upper point is ≥ tempb, and takes the lower value if that segment has zero width. A
    ''' level above the last breakpoint shows a message, closes the report and ends the program.
    ''' Example: breakpoints 0, 1, 2 with values 100, 80, 40 and tempb = 1.5 give 80 − 20 = 60.
    ''' </summary>
    Private Sub StateCalc(ByVal kmat As Integer, ByRef coeff As Single, ByVal tempb As Double)
        Dim psid, psip, pcc As Single
        Dim k, l As Integer

        If NMdiv(kmat) = 0 Then
            coeff = Rmyu(kmat, 0)
            Return
        End If
        For k = 1 To NMdiv(kmat)
            If tempb <= BMat(kmat, k) Then
                psid = BMat(kmat, k) - BMat(kmat, k - 1)
                If psid = 0 Then
                    coeff = Rmyu(kmat, k - 1)
                Else
                    psip = Rmyu(kmat, k) - Rmyu(kmat, k - 1)
                    pcc = (tempb - BMat(kmat, k - 1)) * psip / psid
                    coeff = Rmyu(kmat, k - 1) + pcc
                End If
                l = 1
                Exit For
            End If
        Next k
        If l = 0 Then
            MsgBox("材料番号" & Str(kmat) & "の物性区分をオーバーしました！", , "計算エラー")
            SwK.Close()
            End
        End If

    End Sub

    ''' <summary>
    ''' Adds Ek into the symmetric profile store. Each pair of local dofs ix ≤ jx with free
    ''' equations is ordered so that row ≤ column, and Ek(ix, jx) is added to Tk(Idiag(column) −
    ''' column + row). Only Ek's upper triangle is read, which is all ElemMatrix fills.
    ''' </summary>
    Private Sub Store()
        Dim mb, nb, nz, nzz As Integer
        Dim ix, jx, nx, ny As Integer
        For ix = 1 To Nvar
            nx = NPrefer(ix)
            If nx > 0 Then
                For jx = ix To Nvar
                    ny = NPrefer(jx)
                    If ny > 0 Then
                        mb = NPrefer(ix)
                        If mb > ny Then
                            nz = mb
                            mb = ny
                            ny = nz
                        End If
                        nzz = (Idiag(ny) - ny) + mb
                        Tk(nzz) = Tk(nzz) + Ek(ix, jx)
                    End If
                Next jx
            End If
        Next ix
    End Sub

    ''' <summary>
    ''' Adds the full Ek into the nonsymmetric layout of InitialSet2A. Entry (row nx, column ny)
    ''' goes to Idiag(nx) − (nx − ny) on or below the diagonal, and to Idiag(ny) + (ny − nx) above
    ''' it.
    ''' </summary>
    Private Sub StoreA(ByVal mh As Integer)
        Dim mb, nb, nz, nzz As Integer
        Dim ix, jx, nx, ny As Integer
        For ix = 1 To Nvar
            nx = NPrefer(ix)
            If nx <= 0 Then GoTo 445

            For jx = 1 To Nvar
                ny = NPrefer(jx)
                If ny <= 0 Then GoTo 440

                If nx >= ny Then
                    nzz = Idiag(nx) - (nx - ny)
                Else
                    nzz = Idiag(ny) + ny - nx
                End If

                Tk(nzz) = Tk(nzz) + Ek(ix, jx)
440:        Next jx

445:    Next ix
    End Sub

    ''' <summary>
    ''' Formats a number of seconds as hours, minutes and seconds, adding 1 before rounding the
    ''' seconds. Example: 3725.4 gives 1 h, 2 min and CInt(6.4) = 6 s.
    ''' </summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)
        Dim r3600, rmin As Single
        r3600 = Int(rsec / 3600)
        rsec = rsec - r3600 * 3600
        rmin = Int(rsec / 60)
        rsec = CInt(rsec + 1 - rmin * 60)
        tima = Str(r3600) & "h" & Str(rmin) & "min" & Str(rsec) & "s"
    End Sub

    ''' <summary>
    ''' Returns the seconds from date1 to date2, assuming they are less than a day apart; a
    ''' different calendar date adds 86400. Example: 23:59:50 to 00:00:10 the next day gives 86410 −
    ''' 86390 = 20.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        Dim ft1, ft2, ft3 As Single
        If date1.Date = date2.Date Then 'same day
            ft3 = 0
        Else
            ft3 = 24 * 60 * 60
        End If
        ft1 = 60 * 60 * date1.Hour + 60 * date1.Minute + date1.Second
        ft1 = ft1 + 0.001 * date1.Millisecond
        ft2 = ft3 + 60 * 60 * date2.Hour + 60 * date2.Minute + date2.Second
        ft2 = ft2 + 0.001 * date2.Millisecond
        TimeLap = ft2 - ft1
    End Function

    ''' <summary>
    ''' Recomputes all nodal vectors from the current solution. It clears TUx and TUy (and the
    ''' imaginary parts), sets Tf(0) = 0 so removed dofs read as zero, and sums each element's
    ''' contribution. ElemMatrixVR is used when Ntype is not 2 and KindField is 2 or more,
    ''' ElemMatrixV otherwise. Sums are then divided by Nw. TUA is replaced only after all elements
    ''' are done, so every element still reads the previous magnitude for its material lookup.
    ''' </summary>
    Private Sub VectorCalc()
        Dim ui, kp1 As Integer
        Dim id, nz As Integer
        Dim ie, ip As Integer
        ReDim TUx(Npoint), TUy(Npoint)
        If KindField = 3 Then
            ReDim TUxb(Npoint), TUyb(Npoint)
        End If
        Tf(0) = 0
        Application.DoEvents()
        id = 0

        If Ntype = 2 Or KindField < 2 Then
            For ie = 1 To Nelem
                Call ElemMatrixV(ie)
                If id < 99 Then
                    id = id + 1
                Else
                    Application.DoEvents()
                    id = 0
                End If
            Next ie
        Else
            For ie = 1 To Nelem
                Call ElemMatrixVR(ie)
                If id < 99 Then
                    id = id + 1
                Else
                    Application.DoEvents()
                    id = 0
                End If
            Next ie
        End If

        For ip = 1 To Npoint
            TUx(ip) = TUx(ip) / Nw(ip)
            TUy(ip) = TUy(ip) / Nw(ip)
            TUA(ip) = Math.Sqrt(TUx(ip) * TUx(ip) + TUy(ip) * TUy(ip))
        Next ip

        If KindField = 3 Then
            For ip = 1 To Npoint
                TUxb(ip) = TUxb(ip) / Nw(ip)
                TUyb(ip) = TUyb(ip) / Nw(ip)
            Next ip
        End If

    End Sub

    Private Sub ElMa2DCal3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ki, k1, nbmax, ik1, k2, mb5, mbmax, kp2, kp, mba As Integer
        Dim irx, iter, i, ie, k As Integer
        Dim ib, ih As Integer
        Dim Fw2last, kconv As Integer
        Dim EpsTF, Fwx, Fw2old, rv As Double
        Dim fq, fy, rgx, etime As Single
        Dim xx, xy, xz As Double
        Dim a, b, tm As String
        Dim g As Graphics = PictureBox2.CreateGraphics
        Dim font As Font = New Font("ＭＳ ゴシック", 9)
        Dim brush As Brush = New SolidBrush(Color.Black)
        ' The form is shown and refreshed first because the calculation below runs on the UI
        ' thread; the DoEvents calls keep it responsive.
        Me.Show()
        tm = ""
        Call TimCal(0, tm)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        Me.Refresh()
        Fw1 = 0
        Fw2 = 100

        ' fy is the progress total. The first iteration advances fq by 0.8 and each later one by 1
        ' (0.2 + 0.2 + 0.6), so the bar tracks iterations against NKmax.
        fy = NKmax
        Call ResFile1U()
        a = "初期設定処理  "
        Call TimCal(1, tm)
        a = a & tm
        g.Clear(Color.White)

        g.DrawString(a, font, brush, 1, 1)
        Call GausSet()
        Dim ux(Npoint), uy(Npoint) As Single
        Call AxisValueTreat(ux, uy)

        ' Kcomp starts as the identity, so BandWidth2 gives the width of the input numbering,
        ' which PnumImproveNew then has to beat.
        ReDim Kcomp(Npoint), KRcomp(Npoint)
        For ki = 1 To Npoint
            Kcomp(ki) = ki
        Next ki
        Call BandWidth2(mbmax, Kcomp)
        Call PnumImproveNew(mba, mbmax, ux, uy)
        Application.DoEvents()

        '....... Initial settings for each case
        Call InitialSet1()
        Call TrSet()
        ' mba is recomputed from free equations only, after InitialSet1 has built Lcomp with the
        ' final Kcomp. It then bounds the profile search, the restraint routines and the solvers.
        Call BandWidth(mba)

        ReDim Idiag(Neff), NumDiag(Neff)

        If KindField < 3 Then
            mbmax = mba
            Call InitialSet2(mba)
        Else
            ' The nonsymmetric layout stores both sides of the diagonal, so the full width 2·mba −
            ' 1 is what ResFile2 reports.
            mbmax = 2 * mba - 1
            Call InitialSet2A(mba)
        End If

        '.......Result File Preparation
        Call ResFile2(mbmax)

        Fw2last = 0
        kconv = 0
        iter = 1
        Do
            If NKmax = 1 Then
                a = "要素計算中"
            Else
                a = "iter=" & Str(iter) & " 要素計算"
            End If
            Call TimCal(1, tm)
            a = a & "   " & tm
            g.Clear(Color.White)
            g.DrawString(a, font, brush, 1, 1)
            If iter > 1 Then
                fq = fq + 0.2
                ProgressBar1.Value = 100 * fq / fy
                Dim ftime3 As Date = Now()
                etime = TimeLap(Timst, ftime3)
                rgx = fy - fq
                Call ReqTime(fq, rgx, etime) ' calculation elapse time
            End If
            '.... Nodal source/sink vector

            If Nflux > 0 Then Call FluxSet()
            ' Sources go into Tf before assembly. Tf is zero at this point because InitialSet1
            ' created it and each repeated iteration clears it at the end.
            If NelecP > 0 Then Call QelecSet()
            If KindField <> 1 Then Call QintSet()

            Application.DoEvents()

            '.... Element subroutine

            k1 = 0
            ' Element matrices are built and scattered into Tk one at a time, reusing the shared
            ' Ek and NPrefer.
            For ie = 1 To Nelem
                If KindField < 3 Then
                    Call ElemMatrix(ie, iter)
                    Call Store()
                Else
                    Call ElemMatrixC(ie)
                    Call StoreA(mba)
                End If
                If k1 < 99 Then
                    k1 = k1 + 1
                Else
                    Application.DoEvents()
                    k1 = 0
                End If
            Next ie
            If NKmax = 1 Then
                a = "ｿﾙﾊﾞｰ計算中"
            Else
                a = "iter=" & Str(iter) & " ｿﾙﾊﾞｰ計算"
            End If
            Call TimCal(1, tm)
            a = a & "   " & tm
            g.Clear(Color.White)
            g.DrawString(a, font, brush, 1, 1)
            fq = fq + 0.2
            ProgressBar1.Value = 100 * fq / fy
            If NKmax > 1 Then
                Dim ftime3 As Date = Now()
                etime = TimeLap(Timst, ftime3)
                rgx = fy - fq
                Call ReqTime(fq, rgx, etime) ' calculation elapse time
            End If
            '.... Restraint
            If Nbound > 0 Then
                ' Only restraints with nonzero values reach RestCond here; zero-valued ones were
                ' removed from the equation set in InitialSet1.
                For i = 1 To Nbound
                    If Jrest(i) > 0 Then
                        ib = Kcomp(Nrest(i))
                        rv = Vrest(i)
                        If rv <> 0 Then
                            If KindField < 3 Then
                                Call RestCond(Lcomp(ib), mba, rv)
                            Else
                                ' In the eddy-current case the real dof of the node gets the
                                ' prescribed value and the imaginary dof is held at 0.
                                irx = Ndim * (ib - 1) + 1
                                Call RestCondA(Lcomp(irx), mba, rv)
                                Call RestCondA(Lcomp(irx + 1), mba, 0)
                            End If
                        End If
                    End If
                Next i
            End If
            '..... Solver
            If KindField < 3 Then
                ' Factors and solves in place; afterwards Tf holds the solution for equations
                ' 1..Neff.
                Call Solver1(Neff)
                Call Solver2(mba, Neff)
            Else
                Call Solver1A(mba, Neff)
                Call Solver2A(mba, Neff)
            End If
            If NKmax = 1 Then
                a = "後計算中"
            Else
                a = "iter=" & Str(iter) & " 後計算"
            End If
            Call TimCal(1, tm)
            a = a & "   " & tm
            g.Clear(Color.White)
            g.DrawString(a, font, brush, 1, 1)
            fq = fq + 0.6
            ProgressBar1.Value = 100 * fq / fy
            Dim ftime2 As Date = Now()
            etime = TimeLap(Timst, ftime2)
            rgx = fy - fq
            Call ReqTime(fq, rgx, etime) ' calculation elapse time

            Call VectorCalc()
            ' The last permitted iteration leaves the loop before the convergence test. With NKmax
            ' > 1, kconv then stays 0 and the report states non-convergence; a single-pass run is
            ' taken as converged.
            If iter = NKmax Then
                Fw2last = 1
                If NKmax = 1 Then kconv = 1
                Exit Do
            End If

            ' The run counts as converged when EpsTF ≥ Fwx. From the third iteration on, a change
            ' between five and ten times the previous one also ends the loop, without setting
            ' kconv; other growth keeps iterating.
            Call FluctCheck(Fwx, EpsTF)
            If iter > 1 Then
                If EpsTF >= Fwx Then
                    kconv = 1
                    Fw2last = 1
                ElseIf iter <= 2 Then
                ElseIf Fw2old <= Fwx * 0.1 Then
                ElseIf Fwx <= 5 * Fw2old Then
                Else
                    Fw2last = 1
                End If
                ' When the change did not grow, relaxation is skipped. Otherwise each equation is
                ' damped with RelaxCalc from the two previous solutions, and the change and the
                ' vectors are recomputed.
                If Fwx <= Fw2old Then GoTo 883
                For k = 1 To Neff 'relaxation
                    xx = Tf(k)
                    xy = TfOld(k)
                    xz = TfOldx(k)
                    Call RelaxCalc(xx, xy, xz)
                    Tf(k) = xx
                Next k
                Call FluctCheck(Fwx, EpsTF)
                Call VectorCalc()
            End If
883:        If Fw2last <= 0 Then
                ' Shifts the solution history, then clears Tf and the NumEff entries of Tk, so the
                ' next pass reassembles from zero using coefficients from the new TUA.
                Fw2old = Fwx
                For k = 1 To Neff
                    TfOldx(k) = TfOld(k)
                    TfOld(k) = Tf(k)
                    Tf(k) = 0
                Next k
                For k = 1 To NumEff
                    Tk(k) = 0
                Next k
                iter = iter + 1
            End If
        Loop While Fw2last <= 0

        '.... Output the result
        Application.DoEvents()
        b = ""
        ' Post-processing runs only after convergence. ResFile3 must precede EddyCurrent, because
        ' EddyCurrent replaces TUx and TUy.
        If kconv > 0 Then
            Call ResFile3(iter)
            Select Case KindField
                Case 0 'electric field
                    If NelecP > 0 Then Call ElecForce()
                    Call ElecForce2()
                Case 1 ' magnetic field (no current) - determine permanent magnetization direction
                    If KMenv > 0 And NMdivMax > 0 Then Call MagForce2()
                Case 2 ' magnetic field (including current)
                    Call ForceCalc()
                    If KMenv > 0 And NMdivMax > 0 Then Call MagForce2()
                Case 3 ' Quasi-static (eddy current) field
                    Call EddyCurrent()
                    Call ResFile4()
                    Call Impedance()
                    Call ResFile5()
            End Select
            Call ResFile6()
        Else
            b = "解が収束しませんでした！"
            SwK.WriteLine(b)
        End If
        ProgressBar1.Value = 100
        Call TimCal(1, tm)
        a = "END   " & tm
        SwK.WriteLine(a)
        ' The report is closed before the final message box, so its contents are complete while
        ' the message is showing.
        SwK.Close()
        Label1.Text = "計算終了！"
        Label2.Text = "計算結果をファイルへ出力しました。"
        Label3.Text = a
        If kconv > 0 Then
            a = "計算が終了しました。"
            a = a & vbCrLf & CalcRes
        Else
            a = b
        End If
        Me.BringToFront()
        MsgBox(a, , "計算確認")
        g.Dispose()
        Me.Close()

    End Sub

End Class
