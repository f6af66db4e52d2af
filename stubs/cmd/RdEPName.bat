#!/bin/sh
# Stand-in for the panel's RdEPName.bat (run by DORVONIA's CheckEdgePortConfig): writes the EdgePort USB-serial
# hub's port map to D:\ACTIVE\EPConfig.txt. This machine's hub is the stand-in one, four ports on COM24..COM27
# (the serial instruments of stubs/B310Sim answer there), so the program finds its expected mapping.
mkdir -p "$WINDRIVES/D/Active"
printf 'Device Name: Edgeport/4\r\nPort 01: COM24\r\nPort 02: COM25\r\nPort 03: COM26\r\nPort 04: COM27\r\n' > "$WINDRIVES/D/Active/EPConfig.txt"
