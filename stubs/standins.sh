# Shared by stubs/start-tool.sh and tests/run.sh (source it from the repo root): builds the stand-ins, starts
# the SQL Server, e-PAP cloud Web API and attestation stand-ins on 127.0.0.1, then runs the install stand-in.
STANDIN_PIDS=()

standins_build() {
  local project
  for project in ePAPAIOCRSupportTool/src/ePAPAIOCRSupportTool.vbproj stubs/SqlServer/SqlServerStandIn.vbproj \
                 stubs/EpapCloudWebApi/EpapCloudWebApiStandIn.vbproj stubs/Attestation/AttestationStandIn.vbproj \
                 stubs/Install/InstallStandIn.vbproj; do
    dotnet build -nologo -v q "$project" >/tmp/standins-build.log 2>&1 || { cat /tmp/standins-build.log; return 1; }
  done
  bash stubs/Win32/build.sh ePAPAIOCRSupportTool/src/bin/Debug/net48
}

# standin LOG EXE ARGS…: starts one stand-in and waits for its "listening on" line.
standin() {
  local log=$1; shift
  mono "$@" >"$log" 2>&1 &
  STANDIN_PIDS+=($!)
  for _ in $(seq 1 150); do
    grep -q '^listening on ' "$log" && return 0
    kill -0 "${STANDIN_PIDS[-1]}" 2>/dev/null || break
    sleep 0.2
  done
  cat "$log" >&2; echo "stand-in did not start: $2" >&2; return 1
}

# standins_start FOLDER: the stand-ins' data, the install's folders and the logs go to FOLDER.
standins_start() {
  local work=$1
  mkdir -p "$work/db"
  [ -f "$work/CloudData.xml" ] || cp stubs/EpapCloudWebApi/CloudData.xml "$work/CloudData.xml"
  standin "$work/sqlserver.log" stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe --port 14330 --data "$work/db" \
    --schema ePAPAIOCRSupportTool/src/Schema/ePAPDB.sql || return 1
  standin "$work/cloud.log" stubs/EpapCloudWebApi/bin/Debug/net48/EpapCloudWebApiStandIn.exe --port 18080 --data "$work/CloudData.xml" || return 1
  standin "$work/attestation.log" stubs/Attestation/bin/Debug/net48/AttestationStandIn.exe --port 18081 || return 1
  mono stubs/Install/bin/Debug/net48/InstallStandIn.exe --root "$work" --server 127.0.0.1,14330 --cloud-api http://127.0.0.1:18080/
}

standins_stop() {
  [ ${#STANDIN_PIDS[@]} -gt 0 ] && kill "${STANDIN_PIDS[@]}" 2>/dev/null
  wait 2>/dev/null
  return 0
}
