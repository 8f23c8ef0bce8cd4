#!/bin/bash
# Makes a sample layout for a run of the launcher, afresh each time:
#  - two installed exams beside the exe, each with Registration.exe, uninst.exe, one .url and its
#    exam program, all copies of the stand-in program stubs/StandInProgram;
#  - the same stand-in as explorer.exe in the exe's folder (where Shell finds it when the launcher
#    runs from there) and as /msiexec.exe (Mono's system folder is "", so "\msiexec.exe" is that);
#  - App_path1() = /usr/share/QuadeRen.com/ITESetup with User/, a new database (made from
#    ExamDetails.sql at the first start) and an activation file for JN0-102;
#  - the update server's files in <exe folder>/../update-server, with the installers in dl/;
#  - the launcher's update addresses pointed at that server on 127.0.0.1:8765.
# Usage: sample-layout.sh <folder of IntegratedTestEnvironment.exe>   (needs root for /usr/share)
set -e
exe_dir=$(cd "$1" && pwd)
repo=$(cd "$(dirname "$0")/.." && pwd)
standin=$repo/stubs/StandInProgram/bin/Debug/net48/StandInProgram.exe
[ -f "$standin" ] || dotnet build "$repo/stubs/StandInProgram/StandInProgram.vbproj" >/dev/null
setup=/usr/share/QuadeRen.com/ITESetup

exam() {  # exam <folder name> <url file> <program folder> <program> <home page>
  mkdir -p "$exe_dir/$1/$3"
  cp "$standin" "$exe_dir/$1/Registration.exe"
  cp "$standin" "$exe_dir/$1/uninst.exe"
  cp "$standin" "$exe_dir/$1/$3/$4"
  printf '[InternetShortcut]\r\nURL=%s\r\n' "$5" > "$exe_dir/$1/$2"
}
rm -rf "$exe_dir/JN0-102(JNCIA)" "$exe_dir/SY0-301(Security+)" "$exe_dir/download"
exam "JN0-102(JNCIA)" JNCIA.url JNCIASim JNCIASim.exe http://127.0.0.1:8765/home/JN0-102.html
exam "SY0-301(Security+)" SecurityPlus.url SecPlusSim SecPlusSim.exe http://127.0.0.1:8765/home/SY0-301.html
cp "$standin" "$exe_dir/explorer.exe"
cp "$standin" /msiexec.exe
chmod +x "$exe_dir/explorer.exe" /msiexec.exe   # Mono looks for a program without a path by its x bit

rm -rf "$setup"
mkdir -p "$setup/User" "$setup/JN0-102(JNCIA)/JNCIASim/user"
echo "activation of JN0-102" > "$setup/JN0-102(JNCIA)/JNCIASim/user/PassFile.enc"

server=$(dirname "$exe_dir")/update-server
rm -rf "$server"
cp -r "$repo/stubs/UpdateServer" "$server"
mkdir -p "$server/dl"
for f in JN0-102 SY0-301 200-301 TST-401 ITESetup; do cp "$standin" "$server/dl/$f.exe"; done

sed -i -e 's#https://www\.dalnofen\.com/#http://127.0.0.1:8765/#' -e 's#https://dalnofen\.com/#http://127.0.0.1:8765/#' \
  "$exe_dir/IntegratedTestEnvironment.exe.config"
