' STAND-IN for Microsoft.VisualBasic.Compatibility.VB6 (the Visual Basic 6 compatibility library,
' which Mono and NuGet do not serve). Only the members the forms and the library call, so the
' designer files stay as they are: Format, the twips/pixels conversions at 96 DPI, GetHInstance,
' FontChangeBold, FixedLengthString, ListBoxItem and the Button, Label and TextBox control arrays.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        ''' <summary>
        ''' This stub fixes 15 twips a pixel (96 DPI); the library's Support functions take the
        ''' ratio from the screen's actual DPI, so at other display scales the conversions here give
        ''' other results.
        ''' </summary>
        Private Const TwipsPerPixel As Double = 15

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Style)
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X / TwipsPerPixel
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y / TwipsPerPixel
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * TwipsPerPixel
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * TwipsPerPixel
        End Function

        Public Function GetHInstance() As IntPtr
            Return System.Runtime.InteropServices.Marshal.GetHINSTANCE(System.Reflection.Assembly.GetCallingAssembly().GetModules()(0))
        End Function

        Public Function FontChangeBold(ByVal CurrentFont As System.Drawing.Font, ByVal Bold As Boolean) As System.Drawing.Font
            Dim style As System.Drawing.FontStyle = If(Bold, CurrentFont.Style Or System.Drawing.FontStyle.Bold, CurrentFont.Style And Not System.Drawing.FontStyle.Bold)
            Return New System.Drawing.Font(CurrentFont, style)
        End Function
    End Module

    ''' <summary>A string of a fixed number of characters, padded with spaces.</summary>
    Public Class FixedLengthString
        Private ReadOnly mLength As Integer
        Private mValue As String

        Public Sub New(ByVal MaxChars As Integer)
            mLength = MaxChars
            mValue = New String(" "c, MaxChars)
        End Sub

        Public Property Value() As String
            Get
                Return mValue
            End Get
            Set(ByVal v As String)
                mValue = Left(If(v, "") & New String(" "c, mLength), mLength)
            End Set
        End Property
    End Class

    ''' <summary>A list entry with a display text and an ItemData number.</summary>
    Public Class ListBoxItem
        Public ItemString As String
        Public ItemData As Integer

        Public Sub New(ByVal ItemString As String, ByVal ItemData As Integer)
            Me.ItemString = ItemString
            Me.ItemData = ItemData
        End Sub

        Public Overrides Function ToString() As String
            Return ItemString
        End Function
    End Class

    ''' <summary>A control array: controls by index, whose events reach one handler.</summary>
    Public MustInherit Class BaseControlArray(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly mItems As New Dictionary(Of Short, T)

        Public Event Click As EventHandler
        Public Event Enter As EventHandler
        Public Event KeyPress As KeyPressEventHandler

        Protected Sub New(ByVal Container As IContainer)
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return mItems(Index)
            End Get
        End Property

        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            mItems(Index) = o
            AddHandler o.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler o.Enter, Sub(s, e) RaiseEvent Enter(s, e)
            AddHandler o.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
        End Sub

        Public Function GetIndex(ByVal o As T) As Short
            For Each pair As KeyValuePair(Of Short, T) In mItems
                If pair.Value Is o Then Return pair.Key
            Next
            Return -1
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ButtonArray
        Inherits BaseControlArray(Of Button)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class LabelArray
        Inherits BaseControlArray(Of Label)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits BaseControlArray(Of TextBox)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

End Namespace
