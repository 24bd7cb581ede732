' Stand-in for the maker's GPLApplication library (the suite's applications: names, titles,
' icons and pictures), written from what GUI calls. Icons and pictures are blank placeholders.
Namespace GPLApplication

    Public Enum ApplicationEnum
        None = 0
        GData
        Accounts
        ControlInterface
        Article
        Invoicing
        Export
        Import
        Data
        Inventory
        KTReader
        GClient
        Admin
        Card
        Device
        GRental
        Sale
        AdjustSale
        Transmission
        Stock
        Printing
        Rental
        Information
        Photography
        KTIntegration
        TraceViewer
        CashDesk
        CheckUpdate
    End Enum

    Public Module GPLApplicationInfo
        Public Function GetApplicationName(ByVal app As ApplicationEnum) As String
            Return app.ToString()
        End Function

        Public Function GetApplicationTitle(ByVal app As ApplicationEnum) As String
            Return GetApplicationName(app)
        End Function

        Public Function GetProtectionLaw() As String
            Return "This program is protected by copyright law and international treaties."
        End Function

        Public Function GetApplicationImage(ByVal app As ApplicationEnum) As Image
            Return New Bitmap(32, 32)
        End Function
    End Module

    Public Class GGPLApplication
        Public Function Init() As Boolean
            Return True
        End Function

        Public ReadOnly Property GetProductName() As String
            Get
                Return "GPL"
            End Get
        End Property

        Public Function GetApplicationShortcutName(ByVal app As ApplicationEnum) As String
            Return GetApplicationName(app)
        End Function

        Public Function GetApplicationIcon(ByVal app As ApplicationEnum) As Icon
            Using b As New Bitmap(32, 32)
                Return Icon.FromHandle(b.GetHicon())
            End Using
        End Function
    End Class

End Namespace
