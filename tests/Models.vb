''' <summary>Data files in the program's own layout (Diff1DCom.DfileOutU).</summary>
Public Module Models
    Private Const Bounds As String = "　ステップ番号、境界種類（0:不透過、1:濃度固定、2:濃度伝達、3:濃度流束）、各データ"

    ''' <summary>Two layers of length 1 (D = 1E-09 and 3E-09, 4 meshes each), the concentration fixed
    ''' at 1 and 0 at the ends, and no initial values.</summary>
    Public ReadOnly TwoLayers As String = "
プログラム名,Diffusion1D
二層モデル
層の数, 2
材料データ数, 2
境界条件のステップ数, 1
構造の幅（作画用）, 0.5
初期値データの有無,-1
各層の形状データ（層番号、材料番号、長さ、分割メッシュ数）
   1,   1,   1,   4
   2,   2,   1,   4
各材料の物性区分数（材料番号、区分数)
   1,   0
   2,   0
各材料の物性データ
材料番号, 1
  区分番号、濃度、拡散係数
     0,   0,   1E-09
材料番号, 2
  区分番号、濃度、拡散係数
     0,   0,   3E-09
両端境界のデータ
境界番号, 1
" & Bounds & "
 1,   1,   1,   0
境界番号, 2
" & Bounds & "
 1,   1,   0,   0
"

    ''' <summary>The same two layers with two boundary steps of 1E+08 s: the left end at 1, then at
    ''' 0.</summary>
    Public ReadOnly Cyclic As String = TwoLayers.Replace("ステップ数, 1", "ステップ数, 2").Replace("両端境界のデータ", "境界条件のステップ時間（ステップ番号、時間）
 1,  1E+08
 2,  1E+08
両端境界のデータ").Replace(" 1,   1,   1,   0", " 1,   1,   1,   0
 2,   1,   0,   0").Replace(" 1,   1,   0,   0", " 1,   1,   0,   0
 2,   1,   0,   0")

    ''' <summary>One layer of one material, one step, an initial value of 0.5 at each of its 3
    ''' meshes.</summary>
    Public ReadOnly OneLayer As String = "
プログラム名,Diffusion1D
一層モデル
層の数, 1
材料データ数, 1
境界条件のステップ数, 1
構造の幅（作画用）, 1
初期値データの有無, 1
各層の形状データ（層番号、材料番号、長さ、分割メッシュ数）
   1,   1,   2,   3
各材料の物性区分数（材料番号、区分数)
   1,   0
各材料の物性データ
材料番号, 1
  区分番号、濃度、拡散係数
     0,   0,   2E-09
両端境界のデータ
境界番号, 1
" & Bounds & "
 1,   1,   1,   0
境界番号, 2
" & Bounds & "
 1,   0,   0,   0
初期濃度データ（メッシュ番号、濃度）
層番号, 1
 1,   .5
 2,   .5
 3,   .5
"

    ''' <summary>Four layers of length 1, the materials alternating.</summary>
    Public ReadOnly FourLayers As String = TwoLayers.Replace("層の数, 2", "層の数, 4").Replace("   2,   2,   1,   4", "   2,   2,   1,   4
   3,   1,   1,   4
   4,   2,   1,   4")

    ''' <summary>The model with its boundary values of 0 raised to .5 and .5 at every mesh to start
    ''' with, so that no concentration falls below .5.</summary>
    Public Function Floor(model As String) As String
        Dim meshes = String.Join(vbLf, Enumerable.Range(1, 4).Select(Function(k) " " & k & ",  .5"))
        Return model.Replace(",   1,   0,   0", ",   1,   .5,   0").Replace("有無,-1", "有無, 1") &
            "初期濃度データ（メッシュ番号、濃度）" & vbLf & "層番号, 1" & vbLf & meshes & vbLf & "層番号, 2" & vbLf & meshes & vbLf
    End Function
End Module
