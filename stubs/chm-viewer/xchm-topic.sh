#!/bin/sh
# Help viewer for the program under Mono (MONO_HELP_VIEWER=this script). Mono's Help.ShowHelp runs it
# with "x.chm" or "x.chm::/topic.htm"; xchm takes a topic as "file:x.chm#xchm:/topic.htm".
# share/applications/ beside it names a program for text/html: where none is installed (no web
# browser), xchm's toolkit takes .htm pages for XHTML and shows their source.
export XDG_DATA_DIRS="$(dirname "$(readlink -f "$0")")/share:${XDG_DATA_DIRS:-/usr/local/share:/usr/share}"
case "$*" in
  *::/*) exec xchm "file:${*%%::/*}#xchm:/${*#*::/}" ;;
  *) exec xchm "$*" ;;
esac
