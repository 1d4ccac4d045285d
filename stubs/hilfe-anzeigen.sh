#!/usr/bin/env bash
# Hilfe-Betrachter für Help.ShowHelp unter Mono (MONO_HELP_VIEWER): SolsaLin baut den Pfad der
# CHM-Datei mit Backslashes; hier werden daraus Schrägstriche, dann zeigt xchm die Datei.
exec xchm "${1//\\//}"
