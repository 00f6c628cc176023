Imports System.Runtime.Caching
Imports System.Threading

''' <summary>
''' Keeps shared values in the process-wide MemoryCache.Default, each stored with an absolute
''' expiry, and serialises writes and removals through one module-wide semaphore. A read looks in
''' the cache without the lock. On a miss the caller's factory runs outside the lock, and its result
''' is stored only after a second check under the lock, so the first value stored wins. Updates
''' overwrite the entry. Invalidation removes one key, or every key with a given prefix, through
''' RemoveItem.
''' </summary>
Friend Module Cache

#Region " Enums "

  Public Enum CacheItemNameMatch
    ExactMatch = 0
    StartsWith = 1
  End Enum

#End Region

#Region " Fields "

  ''' <summary>
  ''' Initial count 1, so it acts as a non-reentrant mutex; code that already holds it must not call
  ''' RemoveItem.
  ''' </summary>
  Private s_semaphoreSlim As New SemaphoreSlim(1)

#End Region

#Region " Methods "

  Public Function GetObjectFromCache(Of T)(cacheItemName As String, cacheTimeInSeconds As Integer, objectSettingFunction As Func(Of T)) As T
    Dim defaultCache As ObjectCache = MemoryCache.Default
    Dim itemFromCache As Object = defaultCache(cacheItemName)
    Dim itemFromCacheCast As T = itemFromCache

    If itemFromCache Is Nothing Then
      Dim lockTaken As Boolean = False

      Try
        ' Expiry is fixed before the factory runs, so a 60 second lifetime with a 5 second factory
        ' leaves the item about 55 seconds in the cache.
        Dim policy As New CacheItemPolicy With {.AbsoluteExpiration = DateTimeOffset.Now.AddSeconds(cacheTimeInSeconds)}
        ' Concurrent misses may each invoke the factory. If it throws, lockTaken is still False
        ' and the Finally block releases nothing.
        Dim newItem As T = objectSettingFunction.Invoke()

        s_semaphoreSlim.Wait()
        lockTaken = True
        itemFromCache = defaultCache(cacheItemName)

        If itemFromCache Is Nothing Then
          itemFromCacheCast = newItem
          defaultCache.Set(cacheItemName, itemFromCacheCast, policy)
        Else
          itemFromCacheCast = itemFromCache
        End If
      Catch ex As Exception
        Throw
      Finally
        If lockTaken Then
          s_semaphoreSlim.Release()
        End If
      End Try
    End If

    Return itemFromCacheCast
  End Function

  Public Sub UpdateObjectInCache(Of T)(cacheItemName As String, cacheTimeInSeconds As Integer, value As T)
    Dim defaultCache As ObjectCache = MemoryCache.Default

    s_semaphoreSlim.Wait()

    Try
      Dim policy As New CacheItemPolicy With {.AbsoluteExpiration = DateTimeOffset.Now.AddSeconds(cacheTimeInSeconds)}
      defaultCache.Set(cacheItemName, value, policy)
    Catch ex As Exception
      Throw
    Finally
      s_semaphoreSlim.Release()
    End Try
  End Sub

  Public Sub InvalidateObjectInCache(cacheItemName As String, matchType As CacheItemNameMatch)
    Dim defaultCache As ObjectCache = MemoryCache.Default

    If matchType = CacheItemNameMatch.ExactMatch Then
      If defaultCache.Contains(cacheItemName) Then
        RemoveItem(cacheItemName, defaultCache)
      End If
    ElseIf matchType = CacheItemNameMatch.StartsWith Then
      ' StartsWith is culture-sensitive here, and prefix "Branch" removes both "Branch1" and
      ' "Branches". Each removal takes and releases the semaphore on its own.
      For Each item As KeyValuePair(Of String, Object) In (defaultCache.Where(Function(x) x.Key.StartsWith(cacheItemName)))
        RemoveItem(item.Key, defaultCache)
      Next
    End If
  End Sub

  Public Sub RemoveItem(cacheItemName As String)
    RemoveItem(cacheItemName, MemoryCache.Default)
  End Sub
  Public Sub RemoveItem(cacheItemName As String, cache As ObjectCache)
    s_semaphoreSlim.Wait()

    Try
      cache.Remove(cacheItemName)
    Catch ex As Exception
      Throw
    Finally
      s_semaphoreSlim.Release()
    End Try
  End Sub

#End Region

End Module

Public Class CacheItemWrapper(Of T)

#Region " Properties "

  Public Property Value As T

#End Region

#Region " Constructors "

  Public Sub New(value As T)
    Me.Value = value
  End Sub

#End Region

End Class
