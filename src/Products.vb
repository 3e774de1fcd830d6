''' <summary>
''' Maps four-character ID strings to entries that hold a product's display name, through one
''' module-level dictionary filled once when the module initializes.
''' </summary>
Module Products
    ''' <summary>
    ''' Lookups are exact and case-sensitive, so "000a" misses the "000A" entry. A repeated key in
    ''' this initializer would throw during module initialization.
    ''' </summary>
    Public ProductIDs As New Dictionary(Of String, cProduct) From {
        {"0001", New cProduct("freeDMX AP")},
        {"0002", New cProduct("DXT-ME PRO DMX Merger")},
        {"0003", New cProduct("USB-DMX512 PRO Interface MK2")},
        {"0005", New cProduct("DXT-TSP 1in/2out PRO DMX Truss Splitter")},
        {"0009", New cProduct("USB-DMX512 PRO Interface Kabel")},
        {"000A", New cProduct("DXT Booster")},
        {"0010", New cProduct("DXT-SP 1in/2out PRO DMX RDM Splitter")},
        {"0011", New cProduct("DXT-SP 1in/4out PRO DMX RDM Splitter")},
        {"0012", New cProduct("DXT-SP 1in/8out PRO DMX RDM Splitter")},
        {"0013", New cProduct("DXT DMX Stripe Converter")},
        {"FF00", New cProduct("DMX-RDM Splitter Tester")}
        }

    ''' <summary>
    ''' Holds only the name passed to its constructor.
    ''' </summary>
    Public Class cProduct
        Public ProductName As String
        Public Sub New(ByVal PName As String)
            ProductName = PName
        End Sub
    End Class
End Module
