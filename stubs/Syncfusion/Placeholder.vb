' Stand-in for the Syncfusion WinForms libraries: the types are in the other files of this folder.
