#!/bin/sh
# Stand-in for the desktop's document viewer (DOCUMENT_OPENER of stubs/Desktop/opener.c): shows
# the document's text in a window.
exec xmessage -title "$1" -file "$1"
