#!/usr/bin/env bash
# The installer's part, for this machine: the catalogue template where Connect.resPath() points
# under Mono (with MONO_IOMAP=all, "\Northwind Ltd\\OPTi-Docs\" is /Northwind Ltd/OPTi-Docs/), and
# the settings under Software\OPTi-Docs that the add-in reads but never writes, for this user:
# UpdateURL and ChkUpdatesOnStart. UPDATE_URL and CHECK_ON_START (Yes or No) set them; without
# those, settings already there are kept and missing ones get the defaults.
# Needs write access to / (run it as root).
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "/Northwind Ltd/OPTi-Docs/System"
cp "$here/src/System/DocumentXML.xml" "/Northwind Ltd/OPTi-Docs/System/DocumentXML.xml"
csharp -e '
var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\OPTi-Docs");
foreach (var s in new[] { new[] { "UpdateURL", "'"${UPDATE_URL:-}"'", "http://www.docvendor.example/opti-docs/current" },
                          new[] { "ChkUpdatesOnStart", "'"${CHECK_ON_START:-}"'", "Yes" } })
    if (s[1] != "") key.SetValue(s[0], s[1]);
    else if (key.GetValue(s[0]) == null) key.SetValue(s[0], s[2]);
key.Close();'
