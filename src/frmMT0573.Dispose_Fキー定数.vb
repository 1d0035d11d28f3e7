'************************************************************************************************
'　プログラム名  ：発注予約入力(frmMT0573) .vb
'************************************************************************************************

Imports System.xml
Imports System.data
Imports System.data.OracleClient
Imports GrapeCity.Win.ElTabelle
Imports clsCommDB
Imports MT0556

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMT0573
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container can be Nothing when the designer has added nothing to it, and
        ' when disposing is False the call comes from finalization, where managed objects must not
        ' be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base class is disposed in every case, even when components is Nothing, so the form's
        ' own resources are still released.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    '************************************************************************************************
    '　クラス定数宣言（プロパティ）
    '************************************************************************************************

    '************************************************************************************************
    '　モジュール定数宣言（Ｆキー）
    '************************************************************************************************
    '何のコントロールにフォーカスがあっても常に働く機能、Ｆキー関連
    Private Const F終了 As Integer = 1
    ''' <summary>
    ''' The key numbers are all distinct, so each can select its own entry, and 2 and 4 have no
    ''' constant in this class.
    ''' </summary>
    Private Const F中止 As Integer = 3
    Private Const F取込HT As Integer = 5
    Private Const F新規 As Integer = 6
    Private Const F商品選択 As Integer = 7
    Private Const F削除 As Integer = 8
    ''' <summary>
    ''' F値引 is the highest value, so any array indexed by these constants needs at least ten
    ''' entries.
    ''' </summary>
    Private Const F値引 As Integer = 9

    '*************************************************************************************************
    '　モジュール変数宣言
    '*************************************************************************************************
    'Ｆキー制御配列（画面項目の使用可・不可を制御する）

    'キャンセルチェック用フラグ
    'セル移動チェック用フラグ
    'ｶｰｿﾙキー制御用ﾌﾗｸﾞ

    '移動順序制御配列

    '画面定義書き込み用クラス

    'ダブルクリックチェック用

    '初期Inni状態

    ' 値段基準日自動採用

    ' 即時反映

    ' 次の行へ移動

    ' マウスイベント用 マウス座標

    ' 伝票№入力位置
End Class
