/* Stand-in for the dongle's driver installer (SoftDogSetup.dll: InstDriver, UninstallDriver).
 * No Windows driver can be installed here, so both answer a failure code from
 * clsDog.Dongle_Error: 0xBBD "Unknown operating system." and 0xBBF "none of this type driver is
 * installed". */
int InstDriver(int a) { (void)a; return 0xBBD; }
int UninstallDriver(int a) { (void)a; return 0xBBF; }
