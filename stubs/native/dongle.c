/* Stand-in for the USB dongle library (Win32dll / Win64dll: DogRead, DogWrite). The dongle is a
 * licence device and none is present here: every read and write answers 0xBC4, which
 * clsDog.Dongle_Error names "No USB dog device is found.". */
#define NO_USB_DOG 0xBC4

int DogRead(int bytes, int addr, void *data) { (void)bytes; (void)addr; (void)data; return NO_USB_DOG; }
int DogWrite(int bytes, int addr, void *data) { (void)bytes; (void)addr; (void)data; return NO_USB_DOG; }
