/* Stand-in for the native dongle driver Win64dll.dll that 006's MyDog calls through DllImport:
 * the dongle's memory is a fixed block in this process. Built with gcc into libWin64dll.so
 * (see Win64dll.targets); Mono loads it for DllImport("Win64dll.dll"). */
#include <string.h>

#define DOG_MEMORY_SIZE 200
#define DOG_ERR_BEYOND_END 1

static unsigned char dog_memory[DOG_MEMORY_SIZE];

static int beyond_end(unsigned int bytes, unsigned int addr)
{
    return addr > DOG_MEMORY_SIZE || bytes > DOG_MEMORY_SIZE - addr;
}

/* Copies bytes from the dongle's memory at addr into data; 0 on success. */
unsigned int DogRead(unsigned int bytes, unsigned int addr, unsigned char *data)
{
    if (beyond_end(bytes, addr)) return DOG_ERR_BEYOND_END;
    memcpy(data, dog_memory + addr, bytes);
    return 0;
}

/* Copies bytes from data into the dongle's memory at addr; 0 on success. */
unsigned int DogWrite(unsigned int bytes, unsigned int addr, unsigned char *data)
{
    if (beyond_end(bytes, addr)) return DOG_ERR_BEYOND_END;
    memcpy(dog_memory + addr, data, bytes);
    return 0;
}
