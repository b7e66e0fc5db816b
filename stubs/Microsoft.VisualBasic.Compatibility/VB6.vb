' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not to
' be had here. It holds only the members SelbeFen calls: control arrays, the folder and drive lists,
' and the Format and font helpers, handing on to Microsoft.VisualBasic and System.Drawing.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Style)
        End Function

        Public Function FontChangeGdiCharSet(ByVal CurrentFont As Font, ByVal GdiCharSet As Byte) As Font
            Return New Font(CurrentFont.Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit, GdiCharSet)
        End Function

        Public Function FontChangeName(ByVal CurrentFont As Font, ByVal Name As String) As Font
            Return New Font(Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet)
        End Function

        Public Function FontChangeSize(ByVal CurrentFont As Font, ByVal Size As Single) As Font
            Return New Font(CurrentFont.Name, Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet)
        End Function

    End Module

    ''' <summary>
    ''' A VB6 control array: the form's controls of one name, reached by their index.
    ''' </summary>
    Public Class BaseControlArray(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly mIndices As New Dictionary(Of T, Short)

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Overridable Sub SetIndex(ByVal o As T, ByVal Index As Short)
            mIndices(o) = Index
        End Sub

        Public Function GetIndex(ByVal o As T) As Short
            Return mIndices(o)
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return mIndices.First(Function(p) p.Value = Index).Key
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

    Public Class ButtonArray
        Inherits BaseControlArray(Of Button)

        Public Event Click As EventHandler

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Overrides Sub SetIndex(ByVal o As Button, ByVal Index As Short)
            MyBase.SetIndex(o, Index)
            AddHandler o.Click, Sub(sender, e) RaiseEvent Click(sender, e)
        End Sub

    End Class

    Public Class LabelArray
        Inherits BaseControlArray(Of Label)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

    End Class

    Public Class GroupBoxArray
        Inherits BaseControlArray(Of GroupBox)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

    End Class

    ''' <summary>
    ''' Lists the subfolders of Path; opening one (double-click or Enter) makes it the Path.
    ''' </summary>
    Public Class DirListBox
        Inherits ListBox

        Private msPath As String

        Public Event Change As EventHandler

        Public Sub New()
            Path = FileSystem.CurDir()
        End Sub

        Public Property Path As String
            Get
                Return msPath
            End Get
            Set(ByVal Value As String)
                msPath = System.IO.Path.GetFullPath(Value)
                ' Only the subfolders of Path are listed here, while the library's DirListBox also
                ' lists Path itself and each folder above it, so code that reads the list by index
                ' sees different entries here.
                Items.Clear()
                For Each sDir As String In Directory.GetDirectories(msPath).OrderBy(Function(s) s)
                    Items.Add(System.IO.Path.GetFileName(sDir))
                Next
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            OpenSelected()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter Then OpenSelected()
        End Sub

        Private Sub OpenSelected()
            If SelectedItem IsNot Nothing Then Path = System.IO.Path.Combine(msPath, CStr(SelectedItem))
        End Sub

    End Class

    ''' <summary>
    ''' Lists the machine's roots; Drive is the chosen one.
    ''' </summary>
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            ' The library's DriveListBox shows each drive as a lowercase letter and colon followed
            ' by its volume label, and Drive returns that text; here the items and Drive are the
            ' plain roots from GetLogicalDrives.
            Items.AddRange(Directory.GetLogicalDrives())
        End Sub

        Public Property Drive As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(ByVal Value As String)
                SelectedIndex = Items.IndexOf(Value)
            End Set
        End Property

    End Class

End Namespace
