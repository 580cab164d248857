#!/usr/bin/env bash
# Serves a site folder under Mono with the web host stand-in: bash stubs/WebHost/serve.sh SITE PORT
# (after `dotnet build AdvForm.slnx`). Copies 001, 003, stubs/ and the host into SITE/bin, writes SITE/web.config
# with the stand-ins' settings (the jobs file SITE/jobs.xml, the user directory SITE/directory.xml), puts
# stubs/vbnc on PATH for ASP.NET's VB compiles, prints the pages' addresses and runs the host.
set -eu
site=$(realpath "$1"); port=$2
root=$(realpath "$(dirname "$0")/../..")
mkdir -p "$site/bin"
cp "$root"/001_FENDADEXEVAFFormMaster/src/bin/Debug/net48/FENDADEX.EV.AF.Form.Master.dll \
   "$root"/003_FENDADEXEVAFMobileFormFunction/src/bin/Debug/net48/FENDADEX.EV.AF.Mobile.Form.Function.dll \
   "$root"/stubs/bin/Debug/net48/stubs.dll \
   "$root"/stubs/WebHost/bin/Debug/net48/WebHost.exe "$root"/stubs/WebHost/bin/Debug/net48/WebHost.exe.config "$site/bin/"
cat > "$site/web.config" <<CONFIG
<?xml version="1.0" encoding="utf-8"?>
<configuration>
  <appSettings>
    <add key="wf_connection_string_jinji" value="$site/directory.xml" />
    <add key="wf_provider_name_jinji" value="SQLSERVER" />
    <add key="wf_job_file" value="$site/jobs.xml" />
    <add key="wf_ws_login_id" value="advws" />
    <add key="wf_ws_password" value="advws" />
    <add key="language_code" value="ja" />
    <add key="color_name" value="blue" />
  </appSettings>
  <system.web>
    <compilation debug="true" defaultLanguage="VB" />
    <customErrors mode="Off" />
  </system.web>
</configuration>
CONFIG
export PATH="$root/stubs:$PATH" MONO_IOMAP=all
for page in "$site"/*.aspx; do echo "http://127.0.0.1:$port/$(basename "$page")"; done
cd "$site"
exec mono bin/WebHost.exe "$site" "$port"
