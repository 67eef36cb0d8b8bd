' The tests check the add-in's start through Globals.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>
