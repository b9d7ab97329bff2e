' Declares the ContToMailControl class, which adds no members of its own.
Imports Api
Imports Ixtelix.Windows.Controls

Public Class ContToMailControl



End Class
