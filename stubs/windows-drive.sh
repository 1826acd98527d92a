#!/bin/bash
# Stand-in for a Windows drive C:\, for the folder picker (FolderSelect), which lists drive roots A:\ to Z:\.
# Usage: stubs/windows-drive.sh [FOLDER]   (default: the current folder; start the program there)
# Makes in FOLDER a folder named C:\ (a backslash is a legal name character on Linux) holding Models and
# Include, and a link C: to it. Started under MONO_IOMAP=all, the program's \-joined paths below it resolve.
set -e
cd "${1:-.}"
mkdir -p 'C:\/Models' 'C:\/Include'
ln -sfn 'C:\' 'C:'
