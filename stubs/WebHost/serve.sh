#!/usr/bin/env bash
# Serves a site folder under Mono with the web host stand-in: bash stubs/WebHost/serve.sh SITE PORT
# (after `dotnet build AdvForm.slnx`). Copies 001, 003, stubs/ and the host into SITE/bin, writes SITE/web.config
# with the stand-ins' settings (the jobs file SITE/jobs.xml, the user directory SITE/directory.xml; where the site
# has none, a job 1 of applicant U1 and that user), puts stubs/vbnc on PATH for ASP.NET's VB compiles, prints the
# pages' addresses (a generated page's for job 1, user U1) and runs the host.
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
[[ -f "$site/jobs.xml" ]] || echo '<jobs><job no="1" applicant="U1" /></jobs>' >"$site/jobs.xml"
[[ -f "$site/directory.xml" ]] || echo '<directory><user no="U1" name="山田 太郎" /></directory>' >"$site/directory.xml"
export PATH="$root/stubs:$PATH" MONO_IOMAP=all
for page in "$site"/*.aspx; do
  page=$(basename "$page"); [[ $page == Mobile* ]] && page+='?JobNum=1&UserNum=U1&StageLabel='
  echo "http://127.0.0.1:$port/$page"
done
cd "$site"
exec mono bin/WebHost.exe "$site" "$port"
