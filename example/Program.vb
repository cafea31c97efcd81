Imports Jalnorex.Ixvorio.Framework.Data
Imports Jalnorex.Ixvorio.Framework.Library.Attribute

''' <summary>
''' Example: fills the input of a CmmNumberLogInfo look-up and prints it with the class version.
''' </summary>
Module Program
    ''' <summary>
    ''' Main only fills a CmmNumberLogInfoInputData and echoes its properties to the console, so
    ''' nothing is looked up or stored.
    ''' </summary>
    Sub Main()
        Dim input As New CmmNumberLogInfoInputData
        input.Shoribi = New DateTime(2023, 3, 5, 10, 30, 0)
        input.Shori = "照会"
        input.Naiyo = "番号ログの照会"
        input.Biko = {"備考1", "備考2"}
        input.AccountName = "yamada"
        input.FromJigyoNendo = New Date(2022, 4, 1)
        input.ToJigyoNendo = New Date(2023, 3, 31)
        input.KomonsakiName = "山田商事"
        input.KomonsakiID = "K0001"

        ' The custom format uses HH, which gives a 24-hour clock, and MM for the month, while mm
        ' is minutes.
        Console.WriteLine("Shoribi:        " & input.Shoribi.ToString("yyyy/MM/dd HH:mm:ss"))
        Console.WriteLine("Shori:          " & input.Shori)
        Console.WriteLine("Naiyo:          " & input.Naiyo)
        ' Biko is an array, and String.Join prints its items on one line separated by ", ".
        Console.WriteLine("Biko:           " & String.Join(", ", input.Biko))
        Console.WriteLine("AccountName:    " & input.AccountName)
        ' The two fiscal-year bounds print as one range, joined by " - ".
        Console.WriteLine("JigyoNendo:     " & input.FromJigyoNendo.ToString("yyyy/MM/dd") & " - " & input.ToJigyoNendo.ToString("yyyy/MM/dd"))
        Console.WriteLine("KomonsakiName:  " & input.KomonsakiName)
        Console.WriteLine("KomonsakiID:    " & input.KomonsakiID)

        ' GetCustomAttribute returns Nothing when the type has no ClassVersionAttribute, and then
        ' version.Version on the next line throws NullReferenceException.
        Dim version = CType(System.Attribute.GetCustomAttribute(GetType(CmmNumberLogInfoInputData), GetType(ClassVersionAttribute)), ClassVersionAttribute)
        Console.WriteLine("ClassVersion:   " & version.Version)
    End Sub
End Module
