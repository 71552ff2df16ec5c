/*
 * Stand-in for Porti_IrDA.dll, the printer's Windows CE driver, which cannot be had here; built
 * with gcc into a shared library of that name beside the program. The port "COMn:" is the file
 * COMn in the current directory: what the printer receives is appended to it. The card in the
 * reader is the text file card.txt in the current directory, tracks 1 to 3, one a line; what it
 * reads is broadcast through the coredll.dll stand-in.
 */
#include <fcntl.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define HWND_BROADCAST 0xFFFF
#define DATA 0x44
#define MSR_FAIL 0x4D
#define CAN 0x18

unsigned RegisterWindowMessage(const char *name);
intptr_t SendMessage(intptr_t hwnd, unsigned msg, intptr_t wParam, intptr_t lParam);

static int port = -1;
static unsigned char *spool;
static size_t spool_length, spool_capacity;

static int add_to_spool(const void *data, size_t length)
{
	if (spool_length + length > spool_capacity) {
		spool_capacity = 2 * (spool_length + length);
		spool = realloc(spool, spool_capacity);
	}
	memcpy(spool + spool_length, data, length);
	spool_length += length;
	return (int)length;
}

int InitPrinter(const char *port_name, int baud_rate, int use_protocol)
{
	char *path;

	if (port >= 0)
		return -1;
	if (port_name == NULL || *port_name == '\0')
		return -2;
	path = strndup(port_name, strcspn(port_name, ":"));
	port = open(path, O_WRONLY | O_APPEND);
	free(path);
	if (port < 0)
		return -2;
	if (baud_rate != 9600 && baud_rate != 19200 && baud_rate != 38400 && baud_rate != 57600 && baud_rate != 115200) {
		close(port);
		port = -1;
		return -3;
	}
	return 1;
}

int ControlCommand(const unsigned char *cmd, int length)
{
	if (port < 0)
		return -1;
	return add_to_spool(cmd, length);
}

int SaveSpool(const char *text, int font, int emphasis)
{
	unsigned char mode[3] = { 0x1B, '!', 0 };

	if (port < 0)
		return -1;
	if (font & 1)
		mode[2] |= 0x10;
	if (font & 2)
		mode[2] |= 0x20;
	if (emphasis)
		mode[2] |= 0x08;
	return add_to_spool(mode, sizeof mode) + add_to_spool(text, strlen(text));
}

static unsigned read_le(const unsigned char *bytes, int count)
{
	unsigned value = 0;

	while (count-- > 0)
		value = value << 8 | bytes[count];
	return value;
}

static int is_dark(unsigned char blue, unsigned char green, unsigned char red)
{
	return 299 * red + 587 * green + 114 * blue < 128000;
}

/* Reads an uncompressed 1 or 24 bit BMP and adds it as the raster bit image GS v 0, x dots from
 * the left and y dots from the top. */
int BmpSaveSpool(const char *bmp_path, int x, int y)
{
	char *path, *c;
	FILE *file;
	long size;
	unsigned char *bmp, *raster, *row, header[8] = { 0x1D, 'v', '0', 0 };
	unsigned offset, palette, bits, stride, row_bytes, rows, i, j;
	int width, height, bmp_row, dark, result = -2;

	if (port < 0)
		return -1;
	/* The device's root is the current directory; backslashes separate its folders. */
	path = strdup(bmp_path[0] == '\\' ? bmp_path + 1 : bmp_path);
	for (c = path; *c; c++)
		if (*c == '\\')
			*c = '/';
	file = fopen(path, "rb");
	free(path);
	if (file == NULL)
		return -2;
	fseek(file, 0, SEEK_END);
	size = ftell(file);
	rewind(file);
	bmp = malloc(size > 54 ? size : 54);
	if (fread(bmp, 1, size, file) != (size_t)size || size < 54 || bmp[0] != 'B' || bmp[1] != 'M')
		goto done;
	offset = read_le(bmp + 10, 4);
	width = (int)read_le(bmp + 18, 4);
	height = (int)read_le(bmp + 22, 4);
	rows = abs(height);
	bits = read_le(bmp + 28, 2);
	stride = ((unsigned)width * bits + 31) / 32 * 4;
	palette = 14 + read_le(bmp + 14, 4);
	if ((bits != 1 && bits != 24) || read_le(bmp + 30, 4) != 0 || width <= 0 || height == 0
	    || (bits == 1 && palette + 8 > offset)
	    || offset + (unsigned long)stride * rows > (unsigned long)size)
		goto done;

	row_bytes = (x + width + 7) / 8;
	header[4] = row_bytes & 0xFF;
	header[5] = row_bytes >> 8;
	header[6] = (y + rows) & 0xFF;
	header[7] = (y + rows) >> 8;
	raster = calloc(row_bytes, y + rows);
	for (i = 0; i < rows; i++) {
		/* Rows are stored bottom-up unless the height is negative. */
		bmp_row = height > 0 ? height - 1 - (int)i : (int)i;
		row = bmp + offset + (unsigned long)stride * bmp_row;
		for (j = 0; j < (unsigned)width; j++) {
			if (bits == 24) {
				dark = is_dark(row[3 * j], row[3 * j + 1], row[3 * j + 2]);
			} else {
				const unsigned char *color = bmp + palette + 4 * (row[j / 8] >> (7 - j % 8) & 1);
				dark = is_dark(color[0], color[1], color[2]);
			}
			if (dark)
				raster[(y + i) * row_bytes + (x + j) / 8] |= 0x80 >> (x + j) % 8;
		}
	}
	result = add_to_spool(header, sizeof header) + add_to_spool(raster, (size_t)row_bytes * (y + rows));
	free(raster);
done:
	free(bmp);
	fclose(file);
	return result;
}

int PrintSpool(int delete_spool)
{
	ssize_t written;

	if (port < 0)
		return -1;
	written = write(port, spool, spool_length);
	if (delete_spool)
		spool_length = 0;
	return (int)written;
}

int ClosePrinter(void)
{
	if (port < 0)
		return 0;
	close(port);
	port = -1;
	spool_length = 0;
	return 1;
}

/* False reads track 2 and True track 3, as Form1's buttons '2 Track' and '3 Track' pass it. */
void CardRead(int track2)
{
	unsigned msg = RegisterWindowMessage("VELTENEX_PRT_OK");
	FILE *card;
	char *line = NULL;
	size_t capacity = 0;
	ssize_t length = -1;
	int track;

	if (port < 0)
		return;
	card = fopen("card.txt", "r");
	if (card != NULL) {
		for (track = 1; track <= (track2 ? 3 : 2); track++)
			if ((length = getline(&line, &capacity, card)) < 0)
				break;
		fclose(card);
	}
	if (length >= 0)
		line[strcspn(line, "\r\n")] = '\0';
	if (length >= 0 && line[0] != '\0')
		SendMessage(HWND_BROADCAST, msg, DATA, (intptr_t)line);
	else
		SendMessage(HWND_BROADCAST, msg, MSR_FAIL, 0);
	free(line);
}

void CardCancel(void)
{
	const unsigned char cancel = CAN;

	if (port >= 0)
		write(port, &cancel, 1);
}
