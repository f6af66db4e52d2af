# Sets up the stand-ins for the Windows host (see README.md): builds stubs/*.c with gcc into stubs/out/, makes
# win32.so available under each DLL name the code declares, and sets the environment the programs run in.
# Use from bash: . stubs/env.sh   (WINDRIVES, the folder holding drives C and D, defaults to stubs/out/drives)
STUBS=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
mkdir -p "$STUBS/out"
gcc -shared -fPIC -O2 -o "$STUBS/out/winhost.so" "$STUBS/winhost.c" -ldl
gcc -shared -fPIC -O2 -o "$STUBS/out/win32.so" "$STUBS/win32.c" -ldl -pthread
for n in Kernel32.dll kernel32 kernel32.dll User32.dll user32.dll Advapi32.dll Shell32.dll ewfapi.dll susi.dll; do
    ln -sf win32.so "$STUBS/out/$n"
done
# Mono's own config sends every "Kernel32.dll" call into Mono itself (for four memory calls no code makes); without
# that map, Kernel32.dll is win32.so like kernel32 (FlushFileBuffers, CloseHandle, GetComputerName ...)
sed '/<dllmap dll="i:kernel32.dll">/,/<\/dllmap>/d' /etc/mono/config > "$STUBS/out/mono.config"
export MONO_CONFIG=$STUBS/out/mono.config
export WINDRIVES=${WINDRIVES:-$STUBS/out/drives}
mkdir -p "$WINDRIVES/C" "$WINDRIVES/D"
export MONO_IOMAP=all LD_PRELOAD=$STUBS/out/winhost.so LD_LIBRARY_PATH=$STUBS/out${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}
# stubs/cmd: the panel's batch files that the program runs by name
export PATH=$STUBS/cmd:$PATH
# the Windows fonts the forms are designed with (Microsoft Sans Serif, Arial, Tahoma ...): metric-compatible fonts
export FONTCONFIG_FILE=$STUBS/fonts.conf
# stubs/Management: the WMI stand-in, which Mono loads in place of its own System.Management
export MONO_PATH=$STUBS/Management/bin/Debug/net48${MONO_PATH:+:$MONO_PATH}
