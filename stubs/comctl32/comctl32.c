/* Stand-in for the drag-image functions of Windows' comctl32.dll, which ctrlTreeViewExtended calls
 * through P/Invoke while a tree node is dragged. Windows DLLs can't be had under Mono, so this plain
 * stand-in lets the drag go on: it draws no drag image and reports success, as the callers expect. */
int InitCommonControls(void) { return 1; }
int ImageList_BeginDrag(void *himlTrack, int iTrack, int dxHotspot, int dyHotspot) { return 1; }
int ImageList_DragMove(int x, int y) { return 1; }
void ImageList_EndDrag(void) { }
int ImageList_DragEnter(void *hwndLock, int x, int y) { return 1; }
int ImageList_DragLeave(void *hwndLock) { return 1; }
int ImageList_DragShowNolock(int fShow) { return 1; }
