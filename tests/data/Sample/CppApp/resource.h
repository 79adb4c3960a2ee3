#define IDD_MAIN                        101
#define IDC_GREET                       1001
#define IDS_HELLO                       102
#define IDS_GOODBYE                     103
