''' <summary>
''' Stands for the posting engine of the larger product, which is not part of this project: the
''' posting jobs that the main window runs by reflection (assembly code 6519, the version list's
''' Posting.dll, class galreniaPostingMethods): its worker (talderexMdiParent.BackgroundWorker.vb bw_DoWork) for
''' menus 0030, 0031, 0035, 6801, SR01, J001 and 9611, and menu 6501 (talderexMdiParent.MenuClickHandler.vb). It
''' posts nothing: no file of this project holds what these postings do (no stored procedure, no
''' bulk posting SQL), so each answers "<name>: posting not available" for the status bar instead
''' of "TRUE". Only the members those callers call are here.
''' </summary>
Public Class galreniaPostingMethods

    Private Function notPosted(ByVal methodOf As String) As String
        Return methodOf & ": posting not available"
    End Function

    Public Function spAccountsPost(ByVal partitionOf As String, ByVal indexOf As String) As String
        Return notPosted("spAccountsPost")
    End Function

    Public Function bulkPostingAccounts() As String
        Return notPosted("bulkPostingAccounts")
    End Function

    Public Function spInventoryPost(ByVal partitionOf As String) As String
        Return notPosted("spInventoryPost")
    End Function

    Public Function bulkPostingInventory() As String
        Return notPosted("bulkPostingInventory")
    End Function

    Public Function spTrialPost(ByVal partitionOf As String) As String
        Return notPosted("spTrialPost")
    End Function

    Public Function trialPostingAccounts(ByVal indexOf As String) As String
        Return notPosted("trialPostingAccounts")
    End Function

    Public Function spTextilePost(ByVal partitionOf As String) As String
        Return notPosted("spTextilePost")
    End Function

    Public Function bulkPostingBooking() As String
        Return notPosted("bulkPostingBooking")
    End Function

    Public Function spSerialPost(ByVal partitionOf As String) As String
        Return notPosted("spSerialPost")
    End Function

    Public Function bulkPostingSerial() As String
        Return notPosted("bulkPostingSerial")
    End Function

    Public Function spServicePost(ByVal partitionOf As String) As String
        Return notPosted("spServicePost")
    End Function

    Public Function spTempPost(ByVal partitionOf As String) As String
        Return notPosted("spTempPost")
    End Function

    'Menu 6501 reads a Boolean
    Public Function invoiceTrackingBulkPost() As Boolean
        Return False
    End Function

End Class
