#!/usr/bin/env bash
# Installs what DalriVel needs on Debian (run as root, from this folder) and makes this machine's
# settings, as the Windows setup did.
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq mono-complete xvfb xauth sqlite3 libmono-sqlite4.0-cil gcc \
  mono-fastcgi-server4 nginx-light curl xdotool imagemagick > /dev/null
# The alert poller reads its folder from the registry; the default is a Windows path.
csharp -e 'using (var key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\DalriVel")) key.SetValue("GlobalAlertPollingDirectory", "'"$PWD"'/out/binex");'
# The installed site's desktop icon, whose index the service and the player change.
csharp -e 'using (var key = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(@"CLSID\{112D8FC4-3E15-489c-980F-B73C632E5BE6}\DefaultIcon")) key.SetValue("", "'"$PWD"'/out/Lorroria DalriVel/Lorroria DalriVel.exe,0");'
# The web services' hosts are served by the stand-in on this machine (stubs/ContentServer).
grep -q "dsv2.contentsvc.example" /etc/hosts || echo "127.0.0.1 dsv2.contentsvc.example userinfo.contentsvc.example clicks.contentsvc.example ageverify.example reporter.example" >> /etc/hosts
