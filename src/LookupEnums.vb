''' <summary>Specifies the layout direction for the FenriZa ribbon.</summary>
Public Enum RibbonLayoutMode
    ''' <summary>Traditional Office layout: groups stacked vertically on the same row, buttons stacked within groups.</summary>
    ClassicOffice = 1
    ''' <summary>All groups side by side on one row with regular-sized icons.</summary>
    SameLine = 2
    ''' <summary>All groups side by side on one row with equal-width items and larger icons.</summary>
    EqualWidth = 3
    ''' <summary>Two rows; groups flow left-to-right across both rows with regular-sized buttons.</summary>
    Grid2xN = 4
End Enum

''' <summary>
''' Members have no explicit values, so they number from zero in declaration order: KeepExisting
''' is 0, UseNew 1, Merge 2 and Cancel 3. An unassigned DupAction therefore reads as
''' KeepExisting.
''' </summary>
Public Enum DupAction
    ''' <summary>Keep the current data (no update).</summary>
    KeepExisting
    ''' <summary>Use the new data.</summary>
    UseNew
    ''' <summary>Combine the two data sets.</summary>
    Merge
    ''' <summary>Cancel the current import batch.</summary>
    Cancel
End Enum

''' <summary>
''' Defines the file format types available for data export.
''' </summary>
Public Enum ExportFormat
    ''' <summary>
    ''' Csv is declared first, so its value is 0 and it is the default for any unassigned
    ''' ExportFormat. Later members count up from here, making Firefox 5 and KeePass 8.
    ''' </summary>
    Csv

    ''' <summary>
    ''' Xlsx names the Office Open XML workbook format.
    ''' </summary>
    Xlsx
    ''' <summary>
    ''' Xls names the older binary Excel workbook format, kept apart from Xlsx.
    ''' </summary>
    Xls

    ''' <summary>
    ''' Xml is the generic XML choice, separate from KeePass, which names its own XML layout.
    ''' </summary>
    Xml

    Txt

    ''' <summary>
    ''' Firefox CSV password format - the native export format from Firefox Password Manager.
    ''' </summary>
    Firefox

    ''' <summary>
    ''' LastPass password manager format for importing/exporting credentials.
    ''' </summary>
    LastPass

    ''' <summary>
    ''' Bitwarden password manager CSV format for importing/exporting credentials.
    ''' </summary>
    Bitwarden

    ''' <summary>
    ''' KeePass password manager XML format (KeePass 1.x XML export) for credential interchange.
    ''' </summary>
    KeePass
End Enum
