Imports Microsoft.VisualBasic.Compatibility

Public Class ISetup
    ReadOnly Property Installed() As Boolean
        Get
            ' This property always reports True, and nothing is checked first.
            Installed = True
        End Get
    End Property
    ReadOnly Property CompanyName() As String
        Get
            CompanyName = "Example Software Ltd"
        End Get
    End Property
    ReadOnly Property LegalCopyright() As String
        Get
            LegalCopyright = "Jane Example"
        End Get
    End Property
    ReadOnly Property LegalTrademarks() As String
        Get
            LegalTrademarks = "Jane Example"
        End Get
    End Property
    ReadOnly Property FileDescription() As String
        Get
            FileDescription = "Loan Engine for VB.NET"
        End Get
    End Property
    ReadOnly Property Path() As String
        Get
            Dim objFile As File = New File
            Dim objAssembly As System.Reflection.Assembly

            objAssembly = System.Reflection.Assembly.GetExecutingAssembly
            ' The full file location of the executing assembly is passed to GetPath, so the
            ' result follows wherever the engine's file was loaded from.
            Path = objFile.GetPath(objAssembly.Location)

        End Get
    End Property
    ReadOnly Property ProductName() As String
        Get
            ' The value is read from the shared gstrAppProductName, so it reflects whatever
            ' was last assigned there.
            ProductName = gstrAppProductName
        End Get
    End Property
    ReadOnly Property Title() As String
        Get
            ' The value is read from the shared gstrAppTitle, so it changes whenever that
            ' variable is reassigned.
            Title = gstrAppTitle
        End Get
    End Property
    ReadOnly Property ThreadID() As Integer
        Get
            ' The value identifies the thread that reads the property, so calls from different
            ' threads return different numbers.
            ThreadID = System.Threading.Thread.CurrentThread.ManagedThreadId
        End Get
    End Property
    ReadOnly Property hInstance() As Integer
        Get
            ' The low 32 bits of the module instance handle from VB6.GetHInstance are kept as an Integer.
            hInstance = System.BitConverter.ToInt32(System.BitConverter.GetBytes(VB6.GetHInstance().ToInt64()), 0)
        End Get
    End Property
End Class
