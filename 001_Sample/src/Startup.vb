Option Explicit On
''' <summary>
''' Starts the Loan Calculator: the Database dialog first (Cancel ends the program), then the
''' library is connected to the database the dialog saved, then the calculator is shown, modeless,
''' so the windows it opens come to the front.
''' </summary>
Module Startup

    <STAThread()> _
    Public Sub Main()
        AddHandler Application.Idle, AddressOf EnableTopDialog
        Dim dlgDatabase As New frmDatabase
        dlgDatabase.ShowDialog()
        If dlgDatabase.Cancelled Then Exit Sub

        ConnectDatabase()
        AddHandler frmCalculator.VisibleChanged, AddressOf CalculatorHidden
        Application.Run(frmCalculator)
    End Sub

    ''' <summary>The program ends when the calculator is hidden (Save, Cancel), as when it is closed.</summary>
    Private Sub CalculatorHidden(ByVal sender As Object, ByVal e As EventArgs)
        If Not CType(sender, Form).Visible Then Application.ExitThread()
    End Sub

    ''' <summary>
    ''' Mono gives back the forms a dialog disabled only when the dialog is closed, and these dialogs
    ''' (licence, fees, insurances) end hidden: the innermost dialog still shown, and the windows
    ''' opened after it, are enabled again.
    ''' </summary>
    Private Sub EnableTopDialog(ByVal sender As Object, ByVal e As EventArgs)
        Dim front As New List(Of Form)
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso f.Modal Then front.Clear()
            If f.Visible Then front.Add(f)
        Next
        For Each f As Form In front
            If Not f.Enabled Then f.Enabled = True
        Next
    End Sub

    ''' <summary>
    ''' Connects through IDBServer by the saved settings: a connection string; a SQL Server database
    ''' by server and name, its tables built where missing; or an Access file, opened or created
    ''' with its tables.
    ''' </summary>
    Private Sub ConnectDatabase()
        Dim server As New IDBServer
        Dim strServer As String = GetSetting(My.Application.Info.ProductName, "Settings", "Provider", "")
        Dim strDatabase As String = GetSetting(My.Application.Info.ProductName, "Settings", "DatabaseName", "")

        If CBool(GetSetting(My.Application.Info.ProductName, "Settings", "Use Connection String", 0)) Then
            server.Connect(GetSetting(My.Application.Info.ProductName, "Settings", "Connection String", ""))
        ElseIf CBool(GetSetting(My.Application.Info.ProductName, "Settings", "SQL Database", 0)) Then
            server.SQLConnect(strServer, strDatabase)
            Call New IDBStructures().BuildMDBTables()
        Else
            server.CreateMDB(strServer, strDatabase, True)
        End If
    End Sub

    ''' <summary>
    ''' The text the Paid When lists show for a value, in the order of their combo boxes.
    ''' </summary>
    Public Function GetPaidWhenTranslation(ByVal PaidWhen As Loan.PaidWhenEnum) As String
        Select Case PaidWhen
            Case Loan.PaidWhenEnum.First_Installment : Return "First Installment"
            Case Loan.PaidWhenEnum.Spread_In_Installments : Return "Spread in Installments"
            Case Loan.PaidWhenEnum.Last_Installment : Return "Last Installment"
            Case Loan.PaidWhenEnum.Period_Installment : Return "Period Installment"
            Case Else : Return "Custom Installment"
        End Select
    End Function

End Module
