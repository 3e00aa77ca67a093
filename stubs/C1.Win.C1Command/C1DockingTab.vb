' Stand-in for the ComponentOne command library (C1.Win.C1Command): the docking tab and its pages, shown as a
' WinForms TabControl and TabPages.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Private style As TabStyleEnum

        ''' <summary>Gap in pixels between the tab captions.</summary>
        Public Property TabsSpacing As Integer
            Get
                Return Padding.X
            End Get
            Set(value As Integer)
                Padding = New Point(Math.Max(0, value), Padding.Y)
            End Set
        End Property

        ''' <summary>Office2010 draws flat buttons, Office2007 ordinary tabs.</summary>
        Public Property TabStyle As TabStyleEnum
            Get
                Return style
            End Get
            Set(value As TabStyleEnum)
                style = value
                Appearance = If(value = TabStyleEnum.Office2010, TabAppearance.FlatButtons, TabAppearance.Normal)
            End Set
        End Property

        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle

        ''' <summary>An index past the pages (a designer may keep the one of a removed page) leaves the selection as it is.</summary>
        Public Shadows Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(value As Integer)
                If value < TabPages.Count Then MyBase.SelectedIndex = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage

        Public Property TabBackColor As Color
        Public Property TabBackColorSelected As Color
    End Class

    Public Enum TabStyleEnum
        Office2007
        Office2010
    End Enum

    Public Enum VisualStyle
        Custom
        Office2007Blue
        Office2010Black
    End Enum

End Namespace
