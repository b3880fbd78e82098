#!/usr/bin/env bash
# The installer's part, for this machine: the catalogue template where Connect.resPath() points
# under Mono (with MONO_IOMAP=all, "\Northwind Ltd\\OPTi-Docs\" is /Northwind Ltd/OPTi-Docs/), and
# the settings under Software\OPTi-Docs that the add-in reads but never writes, for this user.
# Settings that are there already are kept. Needs write access to / (run it as root).
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "/Northwind Ltd/OPTi-Docs/System"
cp "$here/src/System/DocumentXML.xml" "/Northwind Ltd/OPTi-Docs/System/DocumentXML.xml"
csharp -e '
var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\OPTi-Docs");
if (key.GetValue("UpdateURL") == null) key.SetValue("UpdateURL", "'"${UPDATE_URL:-http://www.docvendor.example/opti-docs/current}"'");
if (key.GetValue("ChkUpdatesOnStart") == null) key.SetValue("ChkUpdatesOnStart", "'"${CHECK_ON_START:-Yes}"'");
key.Close();'
