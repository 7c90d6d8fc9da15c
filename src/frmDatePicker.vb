''' <summary>
''' Asks for the date range of the attendance upload. OK and Cancel set DialogResult. The dates
''' leave as whole dates, since the time-card query compares them with punch dates. A date of
''' Constants.NullDate, which stands for "no date", shows as today.
''' </summary>
Friend NotInheritable Class frmDatePicker

    Public Property DateStart As Date
        Get
            Return dtpStart.Value.Date
        End Get
        Set(value As Date)
            dtpStart.Value = If(value = Constants.NullDate, Date.Today, value.Date)
        End Set
    End Property

    Public Property DateEnd As Date
        Get
            Return dtpEnd.Value.Date
        End Get
        Set(value As Date)
            dtpEnd.Value = If(value = Constants.NullDate, Date.Today, value.Date)
        End Set
    End Property

End Class
