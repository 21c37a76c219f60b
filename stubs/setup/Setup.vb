' Stand-in for the installer that SkipAd starts: it says that it ran, then exits.
Module Setup
    Sub Main()
        Console.WriteLine("Stand-in setup ran.")
    End Sub
End Module
